' Drives the main window's panel switching: the create, edit and run panels, the tab pages of each
' object editor, and the input panels for CRAC cooling specifications. Paired name fields on
' different tab pages are copied into each other whenever a tab control changes page. Choosing an
' object type in the edit combo shows that type's edit tab control and moves the design surface
' selection onto an object of that type. It then hands off to that type's update routine. Option
' Strict Off lets Object values such as ComboBox.SelectedItem be assigned straight to strings and
' text properties.
Option Strict Off
Option Explicit On

Imports WELVOROSim.GraphicsWindow
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports GraphicObjects
Imports System.Math
Imports Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports System.Object

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows the curved-direction input on every check-state change, whether the box is being
    ''' checked or cleared; nothing in this handler hides it again.
    ''' </summary>
    Private Sub curvedVane_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        curvedDirInput.Visible = True
    End Sub

    ''' <summary>
    ''' Keeps the two room name fields in step. Moving to page 0 copies the page-1 field into
    ''' roomName, and moving to page 1 copies roomName into the page-1 field. For example, typing
    ''' "R1" on page 0 and switching to page 1 shows "R1" there. Any other page index copies
    ''' nothing.
    ''' </summary>
    Private Sub roomTabcontrol_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles roomTabcontrol.SelectedIndexChanged
        Select Case roomTabcontrol.SelectedIndex
            Case 0
                roomName.Text = dummyRoomName.Text
            Case 1
                dummyRoomName.Text = roomName.Text
        End Select
    End Sub

    ''' <summary>
    ''' Same two-way copy as the room tabs, for the baffle name pair.
    ''' </summary>
    Private Sub baffletabcontrol_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles baffletabcontrol.SelectedIndexChanged
        Select Case baffletabcontrol.SelectedIndex
            Case 0
                baffleName.Text = dummybaffleName.Text
            Case 1
                dummybaffleName.Text = baffleName.Text
        End Select
    End Sub

    ''' <summary>
    ''' Same two-way copy for the block name pair on the obstruction tabs.
    ''' </summary>
    Private Sub obstructtabcontrol_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles obstructtabcontrol.SelectedIndexChanged
        Select Case obstructtabcontrol.SelectedIndex
            Case 0
                blockName.Text = dummyBlockName.Text
            Case 1
                dummyBlockName.Text = blockName.Text
        End Select
    End Sub

    ''' <summary>
    ''' Reads RackTabcontrol's page but copies the room name pair, in the same directions as
    ''' roomTabcontrol_SelectedIndexChanged.
    ''' </summary>
    Private Sub racktabcontrol_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Select Case RackTabcontrol.SelectedIndex
            Case 0
                roomName.Text = dummyRoomName.Text
            Case 1
                dummyRoomName.Text = roomName.Text
        End Select
    End Sub

    ''' <summary>
    ''' Same two-way copy for the tile name pair.
    ''' </summary>
    Private Sub Tilestabcontrol_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tilestabcontrol.SelectedIndexChanged
        Select Case Tilestabcontrol.SelectedIndex
            Case 0
                tileName.Text = dummytileName.Text
            Case 1
                dummytileName.Text = tileName.Text
        End Select
    End Sub

    ''' <summary>
    ''' Same two-way copy for the CRAC name pair.
    ''' </summary>
    Private Sub cracktabcontrol_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cracktabcontrol.SelectedIndexChanged
        Select Case cracktabcontrol.SelectedIndex
            Case 0
                crackName.Text = dummyCrackName.Text
            Case 1
                dummyCrackName.Text = crackName.Text
        End Select
    End Sub

    ''' <summary>
    ''' Shows exactly one of the three specification panels for indexes 0 to 2. When nothing is
    ''' selected (index -1), the panels keep their current visibility.
    ''' </summary>
    Private Sub crackccSpecificInput_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles crackccSpecificInput.SelectedIndexChanged
        Select Case crackccSpecificInput.SelectedIndex
            Case 0
                heatrejecPanel.Visible = True
                tempdropPanel.Visible = False
                suptempPanel.Visible = False
            Case 1
                heatrejecPanel.Visible = False
                tempdropPanel.Visible = True
                suptempPanel.Visible = False
            Case 2
                heatrejecPanel.Visible = False
                tempdropPanel.Visible = False
                suptempPanel.Visible = True
        End Select

    End Sub

    Private Sub exitMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles exitMenu.Click
        Me.Close()
    End Sub

    Private Sub MenuItem13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        MsgBox("Data Center Tool Version 1.1.3. under development!!")
    End Sub

    ''' <summary>
    ''' Hides only the create panel; the edit and run panels keep whatever visibility they had.
    ''' </summary>
    Private Sub editBttn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        createPanel.Visible = False

    End Sub

    ''' <summary>
    ''' Enters create mode: the create panel is shown and the edit and run panels are hidden, so
    ''' only one mode panel is visible.
    ''' </summary>
    Private Sub createBttn_CheckedChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        createPanel.Visible = True
        runPanel.Visible = False
        editPanel.Visible = False
        objTypesCreate.Visible = True
        ' Preselects the first object type, which requires objTypesCreate to hold at least one
        ' item; an empty list makes Items.Item(0) throw.
        objTypesCreate.Text = objTypesCreate.Items.Item(0)
        createobjBttn.Visible = True
        bttnSaveasDef.Visible = True
        ' The room tabs are only ever shown here, never hidden, so they stay as they were when the
        ' shared flag is False.
        If flag Then
            roomTabcontrol.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Enters edit mode; together with the create and run handlers, this keeps one mode panel
    ''' visible at a time.
    ''' </summary>
    Private Sub editBttn_CheckedChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        editPanel.Visible = True
        createPanel.Visible = False
        runPanel.Visible = False
    End Sub

    ''' <summary>
    ''' Enters run mode, hiding the edit and create panels.
    ''' </summary>
    Private Sub runBttn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        runPanel.Visible = True
        editPanel.Visible = False
        createPanel.Visible = False
    End Sub

    ''' <summary>
    ''' Switches the edit view to the chosen object type. Each matched case leaves exactly one of
    ''' the nine edit tab controls visible and sets Label70's prompt. If the current selection is
    ''' another type, it moves the selection to the first flagged object of the chosen type, then
    ''' calls that type's update routine. Nothing happens unless the design surface already has a
    ''' selection.
    ''' </summary>
    Private Sub editobjTypeInput_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles editobjTypeInput.SelectedIndexChanged
        ' SelectedItem is an Object; with Option Strict Off it is converted to a string
        ' implicitly.
        Dim arg As String = editobjTypeInput.SelectedItem
        ' Every case reads SelectedObject.Type, so the whole switch is skipped while nothing is
        ' selected.
        If Not (DesignSurface1.SelectedObject Is Nothing) Then
            ' Removes the temporary dummyblock from the surface before switching. If DeleteObject
            ' throws, the exception is swallowed and dummyblock keeps its reference, so the next
            ' type change tries the delete again.
            Try
                If Not dummyblock Is Nothing Then
                    DesignSurface1.DeleteObject(dummyblock)
                    dummyblock = Nothing
                End If
            Catch ex As Exception

            End Try
            ' Strings that match no case change nothing beyond the dummyblock removal above.
            Select Case arg
                ' The room has no flag scan: the room graphic is selected directly, and its name
                ' becomes the only entry in the sub-object list.
                Case "ROOM"
                    editCableTabcontrol.Visible = False
                    editCrackTabControl.Visible = False
                    editRackTabControl.Visible = False
                    editTileTabControl.Visible = False
                    editGrilTabcontrol.Visible = False
                    editSupCoolTabControl.Visible = False
                    editblockTabControl.Visible = False
                    editbaffleTabControl.Visible = False
                    editRoomTabControl.Visible = True
                    ' Opens the second page of the room editor by index rather than by a named tab
                    ' page as the other cases do.
                    editRoomTabControl.SelectedIndex = 1
                    DesignSurface1.SelectedObject = roomGraphicobject
                    editsubobjInput.Items.Clear()
                    editsubobjInput.Items.Add(objRoom.RoomName)
                    editsubobjInput.SelectedItem = objRoom.RoomName
                    ' Clearing the text and border hides the prompt, since the room is the only
                    ' choice.
                    Label70.Text = ""
                    Label70.BorderStyle = System.Windows.Forms.BorderStyle.None
                    editsubobjInput.Enabled = True

                Case "CRAC"
                    editsubobjInput.Enabled = True
                    editCableTabcontrol.Visible = False
                    editGrilTabcontrol.Visible = False
                    editRoomTabControl.Visible = False
                    editCrackTabControl.Visible = True
                    editCrackTabControl.SelectedTab = editcrackGeometry
                    editsubobjInput.Items.Clear()
                    editRackTabControl.Visible = False
                    editTileTabControl.Visible = False
                    editSupCoolTabControl.Visible = False
                    editblockTabControl.Visible = False
                    editbaffleTabControl.Visible = False
                    Label70.Text = "Select CRAC from List below or adjacent Graphics Window"
                    Label70.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
                    ' The selection is only moved when it currently holds a different type. If a
                    ' CRAC is already selected, it stays selected rather than jumping to the first
                    ' flagged CRAC. Or evaluates every comparison, which is harmless here because
                    ' each one only reads Type.
                    If DesignSurface1.SelectedObject.Type = "ROOM" Or DesignSurface1.SelectedObject.Type = "BLOCK" _
                    Or DesignSurface1.SelectedObject.Type = "CABLE" Or DesignSurface1.SelectedObject.Type = "TILE" Or _
                    DesignSurface1.SelectedObject.Type = "BAFFLE" Or DesignSurface1.SelectedObject.Type = "RACK" Or _
                     DesignSurface1.SelectedObject.Type = "supcool" Or DesignSurface1.SelectedObject.Type = "GRILL" Then
                        Dim i As Integer
                        ' Picks the first CRAC whose flag is True. For example, with crack_count =
                        ' 3, crackObject(0).flag False and crackObject(1).flag True, the selection
                        ' becomes crackObject(1)'s graphic. If no flag is set, the selection keeps
                        ' its other-type object.
                        For i = 0 To crack_count - 1 'attaches any crac object to SelectedObject
                            If crackObject(i).flag = True Then
                                DesignSurface1.SelectedObject = crackObject(i).crackGraphicObject
                                Exit For
                            End If
                        Next
                    End If
                    ' The update runs before the duct check, and the duct check reads
                    ' crackObject(Crac_id), so Crac_id must index a valid CRAC at that point.
                    editCrackUpdate()
                    ' A Ductflag of 1 disables the geometry inputs; any other value enables them.
                    If crackObject(Crac_id).Ductflag = 1 Then DesableCracGeoForDuct() Else EnableCracGeoForDuct()
                ' Cable cutouts follow the same pattern: hide the other editors, select the first
                ' flagged cable if another type is selected, then refresh through editcableUpdate.
                Case "CABLE CUTOUT"
                    editsubobjInput.Enabled = True

                    editRoomTabControl.Visible = False
                    editCrackTabControl.Visible = False
                    editGrilTabcontrol.Visible = False
                    editRackTabControl.Visible = False
                    editSupCoolTabControl.Visible = False
                    editCableTabcontrol.SelectedTab = editcableGeometry
                    editTileTabControl.Visible = False
                    editblockTabControl.Visible = False
                    editbaffleTabControl.Visible = False
                    editCableTabcontrol.Visible = True
                    editsubobjInput.Items.Clear()

                    Label70.Text = "Select Cable from List below or adjacent Graphics Window"
                    Label70.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
                    If DesignSurface1.SelectedObject.Type = "ROOM" Or DesignSurface1.SelectedObject.Type = "BLOCK" _
                   Or DesignSurface1.SelectedObject.Type = "CRAC" Or DesignSurface1.SelectedObject.Type = "TILE" Or _
                                       DesignSurface1.SelectedObject.Type = "BAFFLE" Or DesignSurface1.SelectedObject.Type = "RACK" Or _
                    DesignSurface1.SelectedObject.Type = "supcool" Or DesignSurface1.SelectedObject.Type = "GRILL" Then
                        Dim i As Integer
                        For i = 0 To cable_count - 1
                            If cableObject(i).flag = True Then
                                DesignSurface1.SelectedObject = cableObject(i).cablegraphicobject
                                Exit For
                            End If
                        Next
                    End If
                    editcableUpdate()

                ' Rack rows follow the same pattern and also empty the adaptive rack list before
                ' editrackUpdate runs.
                Case "ROW OF RACK"
                    editsubobjInput.Enabled = True

                    editRoomTabControl.Visible = False
                    editCrackTabControl.Visible = False
                    editRackTabControl.Visible = True
                    editSupCoolTabControl.Visible = False
                    editRackTabControl.SelectedTab = editRackGeometry
                    editTileTabControl.Visible = False
                    editGrilTabcontrol.Visible = False
                    editblockTabControl.Visible = False
                    editbaffleTabControl.Visible = False
                    editCableTabcontrol.Visible = False
                    editsubobjInput.Items.Clear()
                    cmbRacksForAdaptive.Items.Clear()
                    Label70.Text = "Select Rack from List below or adjacent Graphics Window"
                    Label70.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
                    If DesignSurface1.SelectedObject.Type = "ROOM" Or DesignSurface1.SelectedObject.Type = "BLOCK" _
                    Or DesignSurface1.SelectedObject.Type = "CRAC" Or DesignSurface1.SelectedObject.Type = "TILE" Or _
                     DesignSurface1.SelectedObject.Type = "BAFFLE" Or DesignSurface1.SelectedObject.Type = "CABLE" Or _
                             DesignSurface1.SelectedObject.Type = "supcool" Or DesignSurface1.SelectedObject.Type = "GRILL" Then
                        Dim i As Integer
                        For i = 0 To rack_count - 1
                            If rackObject(i).flag = True Then
                                DesignSurface1.SelectedObject = rackObject(i).rackGraphicobject
                                Exit For
                            End If
                        Next
                    End If
                    editrackUpdate()


                ' Supplemental cooling objects carry the lowercase type "supcool", which is why
                ' that string is absent from this case's list but present in the others.
                Case "Supplemental Cooling"
                    editsubobjInput.Enabled = True

                    editRoomTabControl.Visible = False
                    editCrackTabControl.Visible = False
                    editSupCoolTabControl.Visible = True
                    editSupCoolTabControl.SelectedTab = editsupgeometry
                    editTileTabControl.Visible = False
                    editGrilTabcontrol.Visible = False
                    editblockTabControl.Visible = False
                    editbaffleTabControl.Visible = False
                    editCableTabcontrol.Visible = False
                    editRackTabControl.Visible = False
                    editsubobjInput.Items.Clear()
                    Label70.Text = "Select Object from List below or adjacent Graphics Window"
                    Label70.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle

                    If DesignSurface1.SelectedObject.Type = "ROOM" Or DesignSurface1.SelectedObject.Type = "BLOCK" _
                       Or DesignSurface1.SelectedObject.Type = "CRAC" Or DesignSurface1.SelectedObject.Type = "TILE" Or _
                        DesignSurface1.SelectedObject.Type = "BAFFLE" Or DesignSurface1.SelectedObject.Type = "RACK" Or _
                    DesignSurface1.SelectedObject.Type = "GRILL" Or DesignSurface1.SelectedObject.Type = "CABLE" Then
                        Dim i As Integer
                        For i = 0 To SupCool_count - 1
                            If SupCoolobject(i).flag = True Then
                                DesignSurface1.SelectedObject = SupCoolobject(i).SupCoolGraphicobject
                                Exit For
                            End If
                        Next
                    End If
                    editSupCoolUpdate()


                ' Vent tiles: same pattern, scanning tileobject up to tile_count for the first
                ' flagged tile.
                Case "VENT TILES"
                    editsubobjInput.Enabled = True

                    editCableTabcontrol.Visible = False
                    editRoomTabControl.Visible = False
                    editCrackTabControl.Visible = False
                    editGrilTabcontrol.Visible = False
                    editRackTabControl.Visible = False
                    editTileTabControl.Visible = True
                    editSupCoolTabControl.Visible = False
                    editTileTabControl.SelectedTab = editTileGeometry
                    editsubobjInput.Items.Clear()

                    editblockTabControl.Visible = False
                    editbaffleTabControl.Visible = False

                    Label70.Text = "Select Tile from List below or adjacent Graphics Window"
                    Label70.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
                    If DesignSurface1.SelectedObject.Type = "ROOM" Or DesignSurface1.SelectedObject.Type = "BLOCK" _
                        Or DesignSurface1.SelectedObject.Type = "CRAC" Or _
                    DesignSurface1.SelectedObject.Type = "RACK" Or DesignSurface1.SelectedObject.Type = "BAFFLE" Or _
                            DesignSurface1.SelectedObject.Type = "CABLE" Or DesignSurface1.SelectedObject.Type = "supcool" Or _
                            DesignSurface1.SelectedObject.Type = "GRILL" Then
                        Dim i As Integer
                        For i = 0 To tile_count - 1
                            If tileobject(i).flag = True Then
                                DesignSurface1.SelectedObject = tileobject(i).tileGraphicobject
                                Exit For
                            End If
                        Next
                    End If
                    editTileUpdate()


                ' Grills: same pattern, scanning grilobject up to gril_count.
                Case "GRILL"
                    editsubobjInput.Enabled = True

                    editCableTabcontrol.Visible = False
                    editSupCoolTabControl.Visible = False
                    editRoomTabControl.Visible = False
                    editCrackTabControl.Visible = False
                    editRackTabControl.Visible = False
                    editTileTabControl.Visible = False
                    editGrilTabcontrol.Visible = True
                    editGrilTabcontrol.SelectedTab = editGrilGeometry
                    editsubobjInput.Items.Clear()

                    editblockTabControl.Visible = False
                    editbaffleTabControl.Visible = False

                    Label70.Text = "Select Grill from List below or adjacent Graphics Window"
                    Label70.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
                    If DesignSurface1.SelectedObject.Type = "ROOM" Or DesignSurface1.SelectedObject.Type = "BLOCK" _
                  Or DesignSurface1.SelectedObject.Type = "CRAC" Or _
                  DesignSurface1.SelectedObject.Type = "RACK" Or DesignSurface1.SelectedObject.Type = "TILE" Or _
                         DesignSurface1.SelectedObject.Type = "BAFFLE" Or DesignSurface1.SelectedObject.Type = "supcool" Or _
                         DesignSurface1.SelectedObject.Type = "CABLE" Then
                        Dim i As Integer
                        For i = 0 To gril_count - 1
                            If grilobject(i).flag = True Then
                                DesignSurface1.SelectedObject = grilobject(i).grilGraphicobject
                                Exit For
                            End If
                        Next
                    End If
                    editGrilUpdate()

                ' Blocks: same pattern, scanning blockObject up to block_count before
                ' editblockupdate.
                Case "BLOCK"

                    editsubobjInput.Enabled = True
                    editCableTabcontrol.Visible = False
                    editGrilTabcontrol.Visible = False
                    editRoomTabControl.Visible = False
                    editSupCoolTabControl.Visible = False
                    editCrackTabControl.Visible = False
                    editRackTabControl.Visible = False
                    editTileTabControl.Visible = False
                    editblockTabControl.Visible = True
                    editblockTabControl.SelectedTab = editblockGeometry
                    editbaffleTabControl.Visible = False

                    Label70.Text = "Select Block from List below or adjacent Graphics Window"
                    Label70.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
                    If DesignSurface1.SelectedObject.Type = "ROOM" Or _
                            DesignSurface1.SelectedObject.Type = "RACK" Or DesignSurface1.SelectedObject.Type = "CRAC" Or _
                    DesignSurface1.SelectedObject.Type = "TILE" Or DesignSurface1.SelectedObject.Type = "BAFFLE" Or _
                    DesignSurface1.SelectedObject.Type = "GRILL" Or DesignSurface1.SelectedObject.Type = "CABLE" Or _
                    DesignSurface1.SelectedObject.Type = "supcool" Then
                        Dim i As Integer
                        For i = 0 To block_count - 1
                            If blockObject(i).flag = True Then
                                DesignSurface1.SelectedObject = blockObject(i).blockgraphicobject
                                Exit For
                            End If
                        Next
                    End If
                    editblockupdate()

                ' Baffles are kept in arlBaffleObject and scanned by its Count instead of a
                ' separate counter variable.
                Case "BAFFLE"
                    editsubobjInput.Enabled = True

                    editCableTabcontrol.Visible = False
                    editGrilTabcontrol.Visible = False
                    editRoomTabControl.Visible = False
                    editCrackTabControl.Visible = False
                    editRackTabControl.Visible = False
                    editTileTabControl.Visible = False
                    editblockTabControl.Visible = False
                    editSupCoolTabControl.Visible = False
                    editbaffleTabControl.Visible = True
                    editbaffleTabControl.SelectedTab = editbaffleGeometry
                    editsubobjInput.Items.Clear()
                    ' Seeds the sub-object list with a single "Baffle_0" entry before
                    ' editBaffleupdate runs.
                    editsubobjInput.Items.Add("Baffle_0")
                    Label70.Text = "Select Baffle from List below or adjacent Graphics Window"
                    Label70.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
                    If DesignSurface1.SelectedObject.Type = "ROOM" Or DesignSurface1.SelectedObject.Type = "RACK" Or _
                       DesignSurface1.SelectedObject.Type = "CRAC" Or DesignSurface1.SelectedObject.Type = "TILE" Or _
                       DesignSurface1.SelectedObject.Type = "BLOCK" Or DesignSurface1.SelectedObject.Type = "supcool" Or _
                       DesignSurface1.SelectedObject.Type = "CABLE" Or DesignSurface1.SelectedObject.Type = "GRILL" Then

                        Dim i As Integer
                        ' The new BaffleVO is only a starting value; each loop pass replaces it
                        ' with the list element, and an empty list leaves it unused.
                        Dim objBaffle As New BaffleVO
                        For i = 0 To arlBaffleObject.Count - 1
                            objBaffle = arlBaffleObject(i)
                            If objBaffle.flag = True Then
                                DesignSurface1.SelectedObject = objBaffle.baffleGraphicObject
                                Exit For
                            End If
                        Next

                    End If
                    editBaffleupdate()

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Shows the input panel for the chosen CRAC cooling specification. Index 0 shows heat
    ''' rejection, 1 temperature drop, 2 performance data and 3 supply temperature. The thermo panel
    ''' is visible only for 0 and 1. When a CRAC is selected, the handler reuses updateBttn_Click,
    ''' with this event's sender and arguments, to apply the change. An index of -1 does nothing.
    ''' </summary>
    Private Sub editCrackCCspec_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles editCrackCCspec.SelectedIndexChanged
        Dim cancelflag As Boolean
        cancelflag = True
        Select Case editCrackCCspec.SelectedIndex
            Case 0
                editCrackHeatRejecPanel.Visible = True
                editCrackSupTempPanel.Visible = False
                editCracPerform.Visible = False
                editCrackTempDropPanel.Visible = False
                editthermoPanel.Visible = True
                ' A stored heat rejection below 0.00001 after conversion to watts is treated as
                ' unset. The unit combo is then switched to cpUnit and a default capacity,
                ' converted into that unit, is filled in. Otherwise the stored value and its own
                ' unit are shown. This reads crackObject(Crac_id) even when no CRAC is selected,
                ' so Crac_id must be a valid index.
                If returntoWatt(crackObject(Crac_id).heatRejec, crackObject(Crac_id).heatRejecUnit) < 0.00001 Then
                    editCrackHeatRejecUnit.SelectedIndex = cpUnit
                    editCrackHeatRejecInput.Text = returnCCapUsingUnit(returntoWatt(5.0, 6), cpUnit)
                Else
                    editCrackHeatRejecUnit.SelectedIndex = crackObject(Crac_id).heatRejecUnit
                    editCrackHeatRejecInput.Text = crackObject(Crac_id).heatRejec
                End If
                ' Only a selected CRAC is updated; with no selection or another type, the panels
                ' still switch but nothing is applied.
                If Not DesignSurface1.SelectedObject Is Nothing Then
                    If DesignSurface1.SelectedObject.Type = "CRAC" Then
                        updateBttn_Click(sender, e)
                    End If
                End If
            ' Temperature drop shows its panel with the thermo panel, but unlike index 0 it fills
            ' in no default values.
            Case 1
                editCrackHeatRejecPanel.Visible = False
                editCracPerform.Visible = False
                editCrackTempDropPanel.Visible = True
                editCrackSupTempPanel.Visible = False
                editthermoPanel.Visible = True
                If Not DesignSurface1.SelectedObject Is Nothing Then
                    If DesignSurface1.SelectedObject.Type = "CRAC" Then
                        updateBttn_Click(sender, e)
                    End If
                End If


            ' Performance data is gated by the manufacturer choice, and only when a CRAC is
            ' selected. Index 2 shows a prompt and continues, index 1 needs a type starting with
            ' "F", and index 0 always refuses. A refusal refreshes the CRAC editor and leaves
            ' through Exit Select, so the panels keep their previous visibility.
            Case 2
                If Not DesignSurface1.SelectedObject Is Nothing Then
                    If DesignSurface1.SelectedObject.Type = "CRAC" Then
                        If cracManf.SelectedIndex = 2 Then
                            MsgBox("Please enter the CRAC performance data.", MsgBoxStyle.Information, "CoolSim")
                        End If

                        ' selectedType(0) needs a non-empty type to be selected. A Nothing or
                        ' empty string makes the character index throw before the "F" test.
                        If cracManf.SelectedIndex = 1 Then
                            Dim selectedType As String = cracType.SelectedItem
                            If selectedType(0) <> "F" Then
                                MsgBox("Performance data is not available for this unit.", MsgBoxStyle.Information, _
                                        "CoolSim")
                                editCrackUpdate()
                                Exit Select
                            End If
                        End If
                        If cracManf.SelectedIndex = 0 Then
                            MsgBox("Performance data is not available for this unit.", MsgBoxStyle.Information, _
                                   "CoolSim")

                            editCrackUpdate()
                            Exit Select
                        End If

                    End If

                End If

                ' Reached when no CRAC is selected or the manufacturer check passed; the thermo
                ' panel is hidden for performance data.
                editCrackHeatRejecPanel.Visible = False
                editCracPerform.Visible = True
                editCrackSupTempPanel.Visible = False
                editCrackTempDropPanel.Visible = False
                editthermoPanel.Visible = False
                If Not DesignSurface1.SelectedObject Is Nothing Then
                    If DesignSurface1.SelectedObject.Type = "CRAC" Then
                        updateBttn_Click(sender, e)

                    End If
                End If


            ' Supply temperature shows its own panel and hides the thermo panel, the same as the
            ' performance case.
            Case 3

                editCrackHeatRejecPanel.Visible = False
                editCracPerform.Visible = False
                editCrackSupTempPanel.Visible = True
                editCrackTempDropPanel.Visible = False
                editthermoPanel.Visible = False
                If Not DesignSurface1.SelectedObject Is Nothing Then
                    If DesignSurface1.SelectedObject.Type = "CRAC" Then
                        updateBttn_Click(sender, e)
                    End If
                End If


        End Select
    End Sub

End Class
