' Handles Undo on the main form by reloading the design through readTheScratch and then putting
' the user back on the object that was selected before, matched by name. Most of the code is a set
' of Leave handlers for the room, cable cutout, rack and tile edit fields. Each handler compares
' the field's text with the stored value and, when they differ, builds an Enter KeyEventArgs and
' calls that field's KeyDown handler, so leaving a field commits it the same way pressing Enter
' does. Every handler first requires DesignSurface1.SelectedObject to be set, which
' GroupSelect_Click clears.
Imports System.Math
Imports Microsoft.VisualBasic
Imports GraphicsSurface
Imports PriroLio.GraphicObjects
Imports Welvoro.CoolSim
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization.Formatters.Soap


Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Undo runs in a fixed order: remember the selection, reload, refresh the room, reselect the
    ''' remembered object and open its edit tab, then regenerate ducts with GenrateDuctAll on every
    ''' path.
    ''' </summary>
    Private Sub editUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editUndo.Click

        ' The reference is captured before readTheScratch runs. Only its Type and Name are used
        ' afterwards, to find the matching object among those present after the reload.
        Dim trackselectedobject As GraphicObject = DesignSurface1.SelectedObject

        ' Every later step, including refreshing the room and searching the object arrays by name,
        ' works on the state present after this call.
        readTheScratch()

        'updating the graphic Room Object
        DesignSurface1.SelectedObject = roomGraphicobject
        ' The room is made the selection and refreshed before the Select Case, so the room fields
        ' and graphics are current even when another object is reselected below. It also remains
        ' the selection when no case matches.
        editroomupdate()
        updateGraphics()
        'Room CRAC RACK DUCT Tile Block
        If Not trackselectedobject Is Nothing Then

            ' Each Type string maps to a different label in editobjTypeInput. RACK maps to "ROW OF
            ' RACK", TILE to "VENT TILES", CABLE to "CABLE CUTOUT" and supcool to "Supplemental
            ' Cooling". A case does anything only when its label is in the combo box's Items.
            Select Case trackselectedobject.Type

                ' SELECT2 has no branch of its own, so the room set as the selection above stays
                ' selected.
                Case "SELECT2"

                Case "ROOM"
                    ' Shows only the room tab control among the edit tab controls, sets the type
                    ' combo to ROOM, refreshes the room fields and opens the tab at index 1.
                    If editobjTypeInput.Items.Contains("ROOM") Then
                        DesignSurface1.SelectedObject = roomGraphicobject
                        editPanel.Visible = True
                        editCrackTabControl.BringToFront()
                        editRoomTabControl.Visible = True
                        editCrackTabControl.Visible = False
                        editRackTabControl.Visible = False
                        editTileTabControl.Visible = False
                        editblockTabControl.Visible = False
                        editbaffleTabControl.Visible = False
                        editCableTabcontrol.Visible = False
                        editGrilTabcontrol.Visible = False
                        editSupCoolTabControl.Visible = False
                        editobjTypeInput.SelectedItem = "ROOM"
                        editroomupdate()
                        editRoomTabControl.SelectedIndex = 1
                    End If

                Case "CRAC"

                    If editobjTypeInput.Items.Contains("CRAC") Then
                        ' Scans every slot up to crack_count and considers only entries whose flag
                        ' is True. The loop does not exit on a match, so if several flagged
                        ' entries share the name, each one in turn becomes the selection and the
                        ' last one stays.
                        For tempint = 0 To (crack_count - 1)

                            ' Matching is by Name alone, because the remembered reference may not
                            ' be the same instance as the object present after the reload.
                            If crackObject(tempint).flag = True AndAlso crackObject(tempint).crackGraphicObject.Name = trackselectedobject.Name Then
                                DesignSurface1.SelectedObject = crackObject(tempint).crackGraphicObject
                                editPanel.Visible = True
                                editCrackTabControl.BringToFront()
                                editRoomTabControl.Visible = False
                                editCrackTabControl.Visible = True
                                editRackTabControl.Visible = False
                                editTileTabControl.Visible = False
                                editblockTabControl.Visible = False
                                editbaffleTabControl.Visible = False
                                editCableTabcontrol.Visible = False
                                editGrilTabcontrol.Visible = False
                                editSupCoolTabControl.Visible = False

                                editobjTypeInput.SelectedItem = "CRAC"
                                editCrackUpdate()
                            End If

                        Next tempint
                    End If

                Case "RACK"
                    If editobjTypeInput.Items.Contains("ROW OF RACK") Then
                        ' Same name match as the CRAC case, over rack_count slots. The panel shows
                        ' the rack tab control and the combo is set to "ROW OF RACK" before
                        ' editrackUpdate fills the fields.
                        For tempint = 0 To (rack_count - 1)

                            If rackObject(tempint).flag = True AndAlso rackObject(tempint).rackGraphicobject.Name = trackselectedobject.Name Then
                                DesignSurface1.SelectedObject = rackObject(tempint).rackGraphicobject
                                editPanel.Visible = True
                                editRackTabControl.BringToFront()
                                editRoomTabControl.Visible = False
                                editRackTabControl.Visible = True
                                editCrackTabControl.Visible = False
                                editTileTabControl.Visible = False
                                editblockTabControl.Visible = False
                                editbaffleTabControl.Visible = False
                                editCableTabcontrol.Visible = False
                                editGrilTabcontrol.Visible = False
                                editSupCoolTabControl.Visible = False

                                editobjTypeInput.SelectedItem = "ROW OF RACK"
                                editrackUpdate()
                            End If

                        Next tempint
                    End If

                Case "TILE"

                    If editobjTypeInput.Items.Contains("VENT TILES") Then
                        ' Searches tile_count slots. A matched tile opens the tile tab and sets
                        ' "VENT TILES" in the combo.
                        For tempint = 0 To (tile_count - 1)

                            If tileobject(tempint).flag = True AndAlso tileobject(tempint).tileGraphicobject.Name = trackselectedobject.Name Then
                                DesignSurface1.SelectedObject = tileobject(tempint).tileGraphicobject
                                editPanel.Visible = True
                                editTileTabControl.BringToFront()
                                editRoomTabControl.Visible = False
                                editTileTabControl.Visible = True
                                editCrackTabControl.Visible = False
                                editRackTabControl.Visible = False
                                editblockTabControl.Visible = False
                                editbaffleTabControl.Visible = False
                                editCableTabcontrol.Visible = False
                                editGrilTabcontrol.Visible = False
                                editSupCoolTabControl.Visible = False

                                editobjTypeInput.SelectedItem = "VENT TILES"
                                editTileUpdate()
                            End If

                        Next tempint
                    End If
                Case "BLOCK"

                    If editobjTypeInput.Items.Contains("BLOCK") Then
                        ' Searches block_count slots and opens the block tab for a flagged block
                        ' with the same name.
                        For tempint = 0 To (block_count - 1)

                            If blockObject(tempint).flag = True AndAlso blockObject(tempint).blockgraphicObject.Name = trackselectedobject.Name Then
                                DesignSurface1.SelectedObject = blockObject(tempint).blockgraphicobject
                                editPanel.Visible = True
                                editblockTabControl.BringToFront()
                                editRoomTabControl.Visible = False
                                editblockTabControl.Visible = True
                                editCrackTabControl.Visible = False
                                editRackTabControl.Visible = False
                                editTileTabControl.Visible = False
                                editbaffleTabControl.Visible = False
                                editCableTabcontrol.Visible = False
                                editGrilTabcontrol.Visible = False
                                editSupCoolTabControl.Visible = False

                                editobjTypeInput.SelectedItem = "BLOCK"
                                editblockupdate()
                            End If

                        Next tempint
                    End If

                Case "BAFFLE"

                    If editobjTypeInput.Items.Contains("BAFFLE") Then
                        ' Baffles are held in the collection arlBaffleObject, so the bound comes
                        ' from its Count rather than from a separate counter. Both the flag and
                        ' the graphic object are converted with CType before use.
                        For tempint = 0 To (arlBaffleObject.Count - 1)

                            If CType(arlBaffleObject(tempint).flag, Boolean) = True AndAlso arlBaffleObject(tempint).baffleGraphicObject.Name = trackselectedobject.Name Then
                                DesignSurface1.SelectedObject = CType(arlBaffleObject(tempint).baffleGraphicObject, GraphicObject)
                                editPanel.Visible = True
                                editbaffleTabControl.BringToFront()
                                editRoomTabControl.Visible = False
                                editbaffleTabControl.Visible = True
                                editCrackTabControl.Visible = False
                                editRackTabControl.Visible = False
                                editTileTabControl.Visible = False
                                editblockTabControl.Visible = False
                                editCableTabcontrol.Visible = False
                                editGrilTabcontrol.Visible = False
                                editSupCoolTabControl.Visible = False

                                editobjTypeInput.SelectedItem = "BAFFLE"
                                editBaffleupdate()
                            End If

                        Next tempint
                    End If

                Case "CABLE"

                    If editobjTypeInput.Items.Contains("CABLE CUTOUT") Then
                        ' Searches cable_count slots. A match opens the cable tab and sets "CABLE
                        ' CUTOUT".
                        For tempint = 0 To (cable_count - 1)

                            If cableObject(tempint).flag = True AndAlso cableObject(tempint).cablegraphicobject.Name = trackselectedobject.Name Then
                                DesignSurface1.SelectedObject = cableObject(tempint).cablegraphicobject
                                editPanel.Visible = True
                                editCableTabcontrol.BringToFront()
                                editRoomTabControl.Visible = False
                                editCableTabcontrol.Visible = True
                                editCrackTabControl.Visible = False
                                editRackTabControl.Visible = False
                                editTileTabControl.Visible = False
                                editblockTabControl.Visible = False
                                editbaffleTabControl.Visible = False
                                editGrilTabcontrol.Visible = False
                                editSupCoolTabControl.Visible = False

                                editobjTypeInput.SelectedItem = "CABLE CUTOUT"
                                editcableUpdate()

                            End If

                        Next tempint
                    End If

                Case "GRILL"
                    If editobjTypeInput.Items.Contains("GRILL") Then
                        ' Searches gril_count slots and opens the grill tab for a flagged grill
                        ' with the same name.
                        For tempint = 0 To (gril_count - 1)
                            If grilobject(tempint).flag = True AndAlso grilobject(tempint).grilGraphicobject.Name = trackselectedobject.Name Then
                                DesignSurface1.SelectedObject = grilobject(tempint).grilGraphicobject
                                editPanel.Visible = True
                                editGrilTabcontrol.BringToFront()
                                editRoomTabControl.Visible = False
                                editGrilTabcontrol.Visible = True
                                editCrackTabControl.Visible = False
                                editRackTabControl.Visible = False
                                editTileTabControl.Visible = False
                                editblockTabControl.Visible = False
                                editbaffleTabControl.Visible = False
                                editCableTabcontrol.Visible = False
                                editSupCoolTabControl.Visible = False
                                editobjTypeInput.SelectedItem = "GRILL"
                                editGrilUpdate()
                            End If
                        Next tempint
                    End If
                Case "supcool"
                    If editobjTypeInput.Items.Contains("Supplemental Cooling") Then
                        ' The case label is lower-case "supcool", while the combo item is
                        ' "Supplemental Cooling". The search covers SupCool_count slots.
                        For tempint = 0 To (SupCool_count - 1)
                            If SupCoolobject(tempint).flag = True AndAlso SupCoolobject(tempint).SupCoolGraphicobject.Name = trackselectedobject.Name Then
                                DesignSurface1.SelectedObject = SupCoolobject(tempint).SupCoolGraphicobject
                                editPanel.Visible = True
                                editSupCoolTabControl.BringToFront()
                                editRoomTabControl.Visible = False
                                editSupCoolTabControl.Visible = True
                                editCrackTabControl.Visible = False
                                editRackTabControl.Visible = False
                                editTileTabControl.Visible = False
                                editblockTabControl.Visible = False
                                editbaffleTabControl.Visible = False
                                editCableTabcontrol.Visible = False
                                editGrilTabcontrol.Visible = False
                                editobjTypeInput.SelectedItem = "Supplemental Cooling"
                                editSupCoolUpdate()
                            End If
                        Next tempint
                    End If
            End Select

        Else

            ' With nothing selected before Undo, the room is selected again and its fields
            ' refreshed a second time.
            DesignSurface1.SelectedObject = roomGraphicobject
            editroomupdate()
        End If

        ' Runs after the reselection whichever branch was taken, so the ducts are regenerated for
        ' the reloaded design.
        GenrateDuctAll()

    End Sub
    ''' <summary>
    ''' Entering group-select mode clears the single selection and hides the edit panel. While the
    ''' selection is Nothing, every Leave handler below does nothing.
    ''' </summary>
    Private Sub GroupSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupSelect.Click
        Group_Select_On = True
        DesignSurface1.SelectedObject = Nothing
        editPanel.Visible = False
    End Sub
    ''' <summary>
    ''' Opens a color picker for the grill color. This only works while an object is selected; with
    ''' no selection the dialog is never shown.
    ''' </summary>
    Private Sub editGrilColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editGrilColor.Click
        Dim colorBox As New ColorDialog
        If Not DesignSurface1.SelectedObject Is Nothing Then

            If colorBox.ShowDialog() = DialogResult.OK Then
                editGrilColor.BackColor = colorBox.Color
                ' The chosen color is first stored as the button's BackColor, then
                ' updateBttn_Click is called with the same sender and args. A cancelled dialog
                ' leaves both the color and the object unchanged.
                updateBttn_Click(sender, e)
            Else
            End If
        Else

        End If
    End Sub
    ''' <summary>
    ''' Commits the room length on focus loss, but only when it really changed.
    ''' </summary>
    Private Sub editroomlen_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editroomlen.Leave
        If Not DesignSurface1.SelectedObject Is Nothing Then

            ' The text is converted with returntofeetindex using the selected unit index, then
            ' compared with RoomLength using a tolerance. For example, stored 20 and converted
            ' 20.000004 differ by 0.000004, so nothing is committed, while 20.5 commits. The field
            ' must hold text that CType can convert to Double.
            If (Math.Abs(returntofeetindex(CType(editroomlen.Text, Double), editroomlenUnit.SelectedIndex) - objRoom.RoomLength) > 0.00001) Then

                ' Building an Enter KeyEventArgs lets the existing KeyDown handler do the
                ' validation and update instead of repeating that logic here.
                Dim ev As New System.Windows.Forms.KeyEventArgs(Keys.Enter)
                editroomlen_Keydown(sender, ev)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Mirrors the length handler for RoomWidth, written as an early exit.
    ''' </summary>
    Private Sub editroomWid_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editroomWid.Leave
        If Not DesignSurface1.SelectedObject Is Nothing Then
            Dim ev As New System.Windows.Forms.KeyEventArgs(Keys.Enter)
            ' Like the length check, this width check skips when the converted value differs by
            ' no more than 0.00001.
            If (Math.Abs(returntofeetindex(CType(editroomWid.Text, Double), editroomWidUnit.SelectedIndex) - objRoom.RoomWidth) <= 0.00001) Then Exit Sub
            editroomwid_Keydown(sender, ev)
        End If
    End Sub
    Private Sub editroomName_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editroomName.Leave
        If Not DesignSurface1.SelectedObject Is Nothing Then
            Dim ev As New System.Windows.Forms.KeyEventArgs(Keys.Enter)


            ' The name is passed to the Enter handler before the length check, so a changed name
            ' is committed even when it is too short.
            If (editroomName.Text <> objRoom.RoomName) Then editroomname_Keydown(sender, ev)

            'text name check 
            Dim tempString As String
            tempString = editroomName.Text
            Dim tempstringlen As Integer
            tempstringlen = tempString.Length
            ' The length rule runs on every focus loss, even when the name did not change. For
            ' example, "Rm1" has 3 characters, so the message appears and focus returns to the
            ' field.
            If (tempstringlen < 4) Then
                MsgBox("Room Name should not be less than 4 characters ")
                editroomName.Focus()
            End If

        End If
    End Sub
    ''' <summary>
    ''' Commits the plenum height. Plain text is compared with a number, so the text is converted
    ''' for the comparison and must be numeric.
    ''' </summary>
    Private Sub editroompt_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editroompt.Leave
        If Not DesignSurface1.SelectedObject Is Nothing Then
            Dim ev As New System.Windows.Forms.KeyEventArgs(Keys.Enter)
            ' The stored height is rounded to 2 places to match the displayed precision. For
            ' example, stored 2.3456 shows as 2.35, so text "2.35" is equal and skips the call,
            ' while "2.4" commits.
            If editroompt.Text <> Math.Round(objRoom.PlenumHeight, 2) Then
                editroompt_Keydown(sender, ev)
            End If
            ' This check is separate from the one above, so a zero entry reaches the Enter handler
            ' even when it equals the rounded stored height. If both conditions hold, the handler
            ' is called twice.
            If CType(editroompt.Text, Double) = 0 Then
                editroompt_Keydown(sender, ev)

            End If

        End If
    End Sub
    Private Sub editroomHgh_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editroomHgh.Leave
        If Not DesignSurface1.SelectedObject Is Nothing Then
            Dim ev As New System.Windows.Forms.KeyEventArgs(Keys.Enter)

            ' Same 2-place rounded comparison as the plenum height, applied to RoomHeight.
            If editroomHgh.Text <> Math.Round(objRoom.RoomHeight, 2) Then editroomhgh_Keydown(sender, ev)
        End If
    End Sub
    ''' <summary>
    ''' Only builds the Enter args. No KeyDown handler is called for this field.
    ''' </summary>
    Private Sub returnPlenht_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles returnPlenht.Leave
        If Not DesignSurface1.SelectedObject Is Nothing Then
            Dim ev As New System.Windows.Forms.KeyEventArgs(Keys.Enter)
        End If
    End Sub

    ''' <summary>
    ''' Cable cutout fields are compared against the cableObject entry at Cable_id.
    ''' </summary>
    Private Sub editCableName_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editCableName.Leave
        If Not DesignSurface1.SelectedObject Is Nothing Then
            Dim ev As New System.Windows.Forms.KeyEventArgs(Keys.Enter)
            ' As with the room name, a changed name is committed before the 4-character check. The
            ' check then warns and refocuses even when the name is unchanged.
            If (editCableName.Text <> cableObject(Cable_id).name) Then editCablename_Keydown(sender, ev)

            'text name check 
            Dim tempString As String
            tempString = editCableName.Text
            Dim tempstringlen As Integer
            tempstringlen = tempString.Length
            If (tempstringlen < 4) Then
                MsgBox("Cable Cutout Name should not be less than 4 characters ")
                editCableName.Focus()
            End If


        End If
    End Sub
    Private Sub editCableXDist_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editCableXDist.Leave
        If Not DesignSurface1.SelectedObject Is Nothing Then
            Dim ev As New System.Windows.Forms.KeyEventArgs(Keys.Enter)
            ' The X and Z position, length and width handlers each compare against the stored
            ' value rounded to 2 places, so a difference only in the third decimal does not
            ' trigger a commit.
            If (editCableXDist.Text <> Math.Round(cableObject(Cable_id).x, 2)) Then editCableXDist_KeyDown(sender, ev)
        End If
    End Sub
    Private Sub editCableZDist_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editCableZDist.Leave
        If Not DesignSurface1.SelectedObject Is Nothing Then
            Dim ev As New System.Windows.Forms.KeyEventArgs(Keys.Enter)
            If (editCableZDist.Text <> Math.Round(cableObject(Cable_id).z, 2)) Then editCablezDist_KeyDown(sender, ev)
        End If
    End Sub
    Private Sub editCableLen_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editCableLen.Leave
        If Not DesignSurface1.SelectedObject Is Nothing Then
            Dim ev As New System.Windows.Forms.KeyEventArgs(Keys.Enter)
            If (editCableLen.Text <> Math.Round(cableObject(Cable_id).len, 2)) Then editCablelen_KeyDown(sender, ev)
        End If
    End Sub
    Private Sub editCableWid_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editCableWid.Leave
        If Not DesignSurface1.SelectedObject Is Nothing Then
            Dim ev As New System.Windows.Forms.KeyEventArgs(Keys.Enter)
            If (editCableWid.Text <> Math.Round(cableObject(Cable_id).wid, 2)) Then editCablewid_KeyDown(sender, ev)
        End If
    End Sub
    Private Sub editCableOpen_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editCableOpen.Leave
        If Not DesignSurface1.SelectedObject Is Nothing Then
            Dim ev As New System.Windows.Forms.KeyEventArgs(Keys.Enter)
            ' OrElse short-circuits, so non-numeric text never reaches the numeric comparison.
            ' Such text is sent straight to the Enter handler instead, where it is dealt with.
            If Not IsNumeric(editCableOpen.Text) OrElse (editCableOpen.Text <> Math.Round(cableObject(Cable_id).open, 2)) Then editCableopen_KeyDown(sender, ev)
        End If
    End Sub
    '........RACK OBJECT EDITING.....
    Private Sub editRackName_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editRackName.Leave
        ' Rack fields are compared against the rackObject entry at Rack_id.
        If Not DesignSurface1.SelectedObject Is Nothing Then
            Dim ev As New System.Windows.Forms.KeyEventArgs(Keys.Enter)
            ' A changed rack name is committed first. A name shorter than 4 characters then shows
            ' a warning and focus returns to the field.
            If (editRackName.Text <> rackObject(Rack_id).name) Then editrackname_Keydown(sender, ev)

            'name check to be above 4 characters
            Dim tempString As String
            tempString = editRackName.Text
            Dim tempstringlen As Integer
            tempstringlen = tempString.Length
            If (tempstringlen < 4) Then
                MsgBox("Rack Name should not be less than 4 characters ")
                editRackName.Focus()
            End If
        End If
    End Sub
    Private Sub editRackLen_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editRackLen.Leave
        If Not DesignSurface1.SelectedObject Is Nothing Then
            Dim ev As New System.Windows.Forms.KeyEventArgs(Keys.Enter)
            ' Length, width, height and the X and Z positions use the same 2-place rounded
            ' comparison as the cable fields.
            If (editRackLen.Text <> Math.Round(rackObject(Rack_id).length, 2)) Then editracklen_Keydown(sender, ev)
        End If
    End Sub
    Private Sub editRackWid_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editRackWid.Leave
        If Not DesignSurface1.SelectedObject Is Nothing Then
            Dim ev As New System.Windows.Forms.KeyEventArgs(Keys.Enter)
            If (editRackWid.Text <> Math.Round(rackObject(Rack_id).width, 2)) Then editrackwid_Keydown(sender, ev)
        End If
    End Sub
    Private Sub editRackHgh_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editRackHgh.Leave
        If Not DesignSurface1.SelectedObject Is Nothing Then
            Dim ev As New System.Windows.Forms.KeyEventArgs(Keys.Enter)
            If (editRackHgh.Text <> Math.Round(rackObject(Rack_id).height, 2)) Then editrackhgh_Keydown(sender, ev)
        End If
    End Sub
    Private Sub editracknum_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editracknum.Leave
        If Not DesignSurface1.SelectedObject Is Nothing Then
            Dim ev As New System.Windows.Forms.KeyEventArgs(Keys.Enter)
            ' The rack count is compared without rounding, so the text must convert to a number
            ' equal to num for the call to be skipped.
            If editracknum.Text <> rackObject(Rack_id).num Then editracknum_Keydown(sender, ev)
        End If
    End Sub
    Private Sub editRackXDistInput_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editRackXDistInput.Leave
        If Not DesignSurface1.SelectedObject Is Nothing Then
            Dim ev As New System.Windows.Forms.KeyEventArgs(Keys.Enter)
            If editRackXDistInput.Text <> Math.Round(rackObject(Rack_id).xPos, 2) Then editrackxdistinput_Keydown(sender, ev)
        End If
    End Sub
    Private Sub editRackZDistInput_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editRackZDistInput.Leave
        If Not DesignSurface1.SelectedObject Is Nothing Then
            Dim ev As New System.Windows.Forms.KeyEventArgs(Keys.Enter)
            If editRackZDistInput.Text <> Math.Round(rackObject(Rack_id).zPos, 2) Then editrackzdistinput_Keydown(sender, ev)
        End If
    End Sub
    Private Sub editRackHeatLoadInput_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editRackHeatLoadInput.Leave
        If Not DesignSurface1.SelectedObject Is Nothing Then
            Dim ev As New System.Windows.Forms.KeyEventArgs(Keys.Enter)
            ' The per-rack values heatload, flowRate and tempRise are arrays indexed by the
            ' position chosen in editRackNumber. The field therefore applies to the rack currently
            ' picked in that list, which must have a selection.
            Dim i As Integer = editRackNumber.SelectedIndex
            ' Heat load is compared at 3 decimal places rather than 2. For example, stored 1.2344
            ' rounds to 1.234, so text "1.234" is equal and skips the call.
            If editRackHeatLoadInput.Text <> Math.Round(rackObject(Rack_id).heatload(i), 3) Then editrackheatloadinput_Keydown(sender, ev)
        End If
    End Sub
    Private Sub editRackAirFlowInput_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editRackAirFlowInput.Leave
        If Not DesignSurface1.SelectedObject Is Nothing Then
            Dim ev As New System.Windows.Forms.KeyEventArgs(Keys.Enter)
            Dim i As Integer = editRackNumber.SelectedIndex
            ' Non-numeric air flow text leaves focus without any commit or message, unlike the
            ' cable opening handler, which passes such text on.
            If Not IsNumeric(editRackAirFlowInput.Text) Then Exit Sub
            If editRackAirFlowInput.Text <> Math.Round(rackObject(Rack_id).flowRate(i), 3) Then editrackairflowinput_Keydown(sender, ev)
        End If
    End Sub
    Private Sub editRackTempRiseInput_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editRackTempRiseInput.Leave
        If Not DesignSurface1.SelectedObject Is Nothing Then
            Dim ev As New System.Windows.Forms.KeyEventArgs(Keys.Enter)
            Dim i As Integer = editRackNumber.SelectedIndex
            ' Temperature rise follows the heat load rule: the entry at the editRackNumber index,
            ' compared at 3 decimals.
            If editRackTempRiseInput.Text <> Math.Round(rackObject(Rack_id).tempRise(i), 3) Then editracktempriseinput_Keydown(sender, ev)
        End If
    End Sub

    ''' <summary>
    ''' Expected rise is compared with the expect_Rise value rather than with a member of the rack
    ''' at Rack_id.
    ''' </summary>
    Private Sub editRackExpectRise_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editRackExpectRise.Leave

        If Not DesignSurface1.SelectedObject Is Nothing Then

            Dim ev As New System.Windows.Forms.KeyEventArgs(Keys.Enter)
            If editRackExpectRise.Text <> expect_Rise Then editRackExpectRise_KeyDown(sender, ev)
        End If

    End Sub

    '.....TILE OBJECT EDITING....
    Private Sub editTileName_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editTileName.Leave
        ' Tile fields are compared against the tileobject entry at Tile_id.
        If Not DesignSurface1.SelectedObject Is Nothing Then
            Dim ev As New System.Windows.Forms.KeyEventArgs(Keys.Enter)

            ' The changed name is committed first. The 4-character rule below then runs whether or
            ' not the name changed.
            If editTileName.Text <> tileobject(Tile_id).name Then
                edittilename_Keydown(sender, ev)
            End If

            'text name check 
            Dim tempString As String
            tempString = editTileName.Text
            Dim tempstringlen As Integer
            tempstringlen = tempString.Length
            If (tempstringlen < 4) Then
                MsgBox("Tile Name should not be less than 4 characters ")
                editTileName.Focus()
            End If

        End If
    End Sub
    Private Sub editTileNum_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editTileNum.Leave
        If Not DesignSurface1.SelectedObject Is Nothing Then
            Dim ev As New System.Windows.Forms.KeyEventArgs(Keys.Enter)
            ' The tile count is compared unrounded, like the rack count.
            If editTileNum.Text <> tileobject(Tile_id).num Then edittilenum_Keydown(sender, ev)
        End If
    End Sub
    Private Sub editTileXDistInput_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editTileXDistInput.Leave
        If Not DesignSurface1.SelectedObject Is Nothing Then
            Dim ev As New System.Windows.Forms.KeyEventArgs(Keys.Enter)
            ' The X and Z distances are compared at 2 decimals, so only a change visible at the
            ' displayed precision commits.
            If editTileXDistInput.Text <> Math.Round(tileobject(Tile_id).xdist, 2) Then edittilexdistinput_Keydown(sender, ev)
        End If
    End Sub
    Private Sub editTileZDistInput_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editTileZDistInput.Leave
        If Not DesignSurface1.SelectedObject Is Nothing Then
            Dim ev As New System.Windows.Forms.KeyEventArgs(Keys.Enter)
            If editTileZDistInput.Text <> Math.Round(tileobject(Tile_id).zdist, 2) Then edittilezdistinput_Keydown(sender, ev)
        End If
    End Sub
    Private Sub editTileopenAreaInput_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editTileopenAreaInput.Leave

        If Not DesignSurface1.SelectedObject Is Nothing Then
            Dim ev As New System.Windows.Forms.KeyEventArgs(Keys.Enter)
            ' Open area is stored per tile in perOpenArea, so the index comes from editTileNumber.
            ' Its selection picks which tile's value the field edits.
            Dim i As Integer = editTileNumber.SelectedIndex
            ' Compared at 2 decimals. For example, a stored 25.004 rounds to 25, so text "25"
            ' skips the call, while "30" commits.
            If editTileopenAreaInput.Text <> Math.Round(tileobject(Tile_id).perOpenArea(i), 2) Then edittileopenareainput_Keydown(sender, ev)
        End If

    End Sub
End Class
