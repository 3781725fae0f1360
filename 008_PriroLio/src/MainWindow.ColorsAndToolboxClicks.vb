' Handles clicks and selection changes for the main window's create, edit and run panels. It
' switches which panel and tab control is visible, opens color pickers, and turns dependent inputs
' on or off for racks, baffles, vanes and tiles. Edit-side handlers share one pattern: they act
' only while DesignSurface1 has a selected object, and they push the form's values to that object
' with updateBttn_Click, or with roomUpdate for the room. When several edit controls are set at
' once, the selection is cleared first and restored afterwards, so handlers that check the
' selection (as those here do) skip their updates while values change, and one update follows.
' Tile edits also read the shared dis_mode1 and dis_mode2 fields, which decide whether a change
' applies at once or first asks the user to save the model under a new name.
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Security.Permissions

Imports System.Xml.Serialization
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary

Imports PriroLio.Welvoro
Imports PriroLio.Welvoro.MathFunctions
Imports PriroLio.Welvoro.Grid
Imports PriroLio.Welvoro.GridProperty
Imports PriroLio.Welvoro.DesignSurface
Imports PriroLio.Welvoro.Transforms
Imports PriroLio.Welvoro.Units
Imports PriroLio.Welvoro.RSFLib
Imports PriroLio.Welvoro.Chart

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Switches the rack edit form between its two thermal inputs. Index 0 shows the heat-load
    ''' panel and enables the expected-rise inputs; index 1 shows the temperature-rise panel and
    ''' disables them. Any other index changes nothing. Each case ends with one updateBttn_Click
    ''' when an object is selected.
    ''' </summary>
    Private Sub editRackThermalCond_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles editRackThermalCond.SelectedIndexChanged

        Select Case editRackThermalCond.SelectedIndex
            Case 0
                editRackHeatLoadPanel.Visible = True
                editRackTempRisePanel.Visible = False


                Dim gp As PriroLio.GraphicObjects.GraphicObject

                ' The selection is held in gp and cleared while the controls below change, so
                ' guarded handlers that react to them see no object. It is put back at the end of
                ' the case.
                gp = DesignSurface1.SelectedObject
                DesignSurface1.SelectedObject = Nothing
                editRackExpectRise.Enabled = True
                editRackExpectRiseUnit.Enabled = True
                estimateCFMforRack.Enabled = True
                ' The unit box follows tmUnit. The default rise is 20 in unit index 0, converted
                ' by returntoKelvin and then into tmUnit, so the same default appears in whatever
                ' temperature unit is current.
                editRackExpectRiseUnit.SelectedIndex = tmUnit
                editRackExpectRise.Text = returntempusingUnit(returntoKelvin(20, 0), tmUnit)
                Label306.Enabled = True
                DesignSurface1.SelectedObject = gp

                ' This holds only if gp was not Nothing. With nothing selected, the form still
                ' changes but no update is sent.
                If Not DesignSurface1.SelectedObject Is Nothing Then
                    updateBttn_Click(sender, e)
                Else
                End If

            Case 1
                editRackHeatLoadPanel.Visible = False
                editRackTempRisePanel.Visible = True

                editRackExpectRise.Enabled = False
                editRackExpectRiseUnit.Enabled = False
                estimateCFMforRack.Enabled = False
                Label306.Enabled = False
                ' Same default as in case 0, written to the temperature-rise input instead.
                editRackTempRiseUnit.SelectedIndex = tmUnit
                editRackTempRiseInput.Text = returntempusingUnit(returntoKelvin(20, 0), tmUnit)

                ' Here the controls are set before the selection is cleared, so the clear and the
                ' restore sit back to back with nothing between them.
                Dim gp2 As PriroLio.GraphicObjects.GraphicObject
                gp2 = DesignSurface1.SelectedObject
                DesignSurface1.SelectedObject = Nothing

                DesignSurface1.SelectedObject = gp2


                If Not DesignSurface1.SelectedObject Is Nothing Then
                    updateBttn_Click(sender, e)
                Else
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Has no Handles clause and an empty body, so tab changes on the rack edit form run no code
    ''' here.
    ''' </summary>
    Private Sub editRackTabControl_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' These tab-change handlers are wired with Handles but have empty bodies, so switching tabs
    ''' only changes the visible page.
    ''' </summary>
    Private Sub editblockTabControl_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles editblockTabControl.SelectedIndexChanged
    End Sub

    Private Sub editbaffleTabControl_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles editbaffleTabControl.SelectedIndexChanged
    End Sub

    Private Sub editCrackTabControl_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub editTileTabControl_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles editTileTabControl.SelectedIndexChanged

    End Sub

    Private Sub editcableTabControl_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles editCableTabcontrol.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Enters create mode: shows the create panel and its object-type list, and hides edit and run.
    ''' It resets the type list to its first entry, so the list must hold at least one item or
    ''' Items(0) throws.
    ''' </summary>
    Private Sub createmenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles createmenu.Click
        createPanel.Visible = True
        editPanel.Visible = False
        runPanel.Visible = False
        objTypesCreate.Visible = True
        objTypesCreate.Text = objTypesCreate.Items(0)


        createobjBttn.Visible = True
        bttnSaveasDef.Visible = True
        ' The room tab is shown only when flag is True; otherwise its visibility stays as it was.
        If flag = True Then
            roomTabcontrol.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Shows only the run panel and hides create and edit.
    ''' </summary>
    Private Sub runMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        createPanel.Visible = False
        editPanel.Visible = False
        runPanel.Visible = True

    End Sub

    ''' <summary>
    ''' Shows only the edit panel. Unlike createmenu_Click, it resets no list or tab.
    ''' </summary>
    Private Sub editmenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles editmenu.Click
        createPanel.Visible = False
        editPanel.Visible = True
        runPanel.Visible = False

    End Sub


    ''' <summary>
    ''' Reads RackThermalCond rather than the sender, so it mirrors that box's index. 0 shows the
    ''' heat-load panel and 1 the temperature-rise panel. Any other index, such as -1 when nothing
    ''' is chosen, leaves both panels as they were.
    ''' </summary>
    Private Sub rackthermCondInput_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Select Case RackThermalCond.SelectedIndex
            Case 0
                rackheatloadPanel.Visible = True
                rackTempRisePanel.Visible = False
            Case 1
                rackheatloadPanel.Visible = False
                rackTempRisePanel.Visible = True
        End Select


    End Sub

    ''' <summary>
    ''' The open-area input and its label are shown only while flow through the baffle is allowed.
    ''' The toggle is then pushed to the selected object, if there is one.
    ''' </summary>
    Private Sub editbaffleAllowFlowInput_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If editbaffleAllowFlowInput.Checked Then
            Label117.Visible = True
            editBafflePerOpenAreaInput.Visible = True
        Else
            Label117.Visible = False
            editBafflePerOpenAreaInput.Visible = False
        End If

        If Not DesignSurface1.SelectedObject Is Nothing Then
            updateBttn_Click(sender, e)
        Else
        End If

    End Sub
    ''' <summary>
    ''' Create-side counterpart: toggles the open-area panel and sends no update.
    ''' </summary>
    Private Sub baffleAllowFlowInput_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles baffleAllowFlowInput.CheckedChanged
        If baffleAllowFlowInput.Checked = True Then
            bafflePerOpenAreaPanel.Visible = True
        Else
            bafflePerOpenAreaPanel.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Only shows a message box; no state changes.
    ''' </summary>
    Private Sub MenuItem8_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        MsgBox("Under Development !!")
    End Sub
    ''' <summary>
    ''' Shows the curved-flow direction list for a new vane and fills it by comparing the raw crack
    ''' length and width texts. CDbl throws if either text is not a number, and no unit conversion
    ''' is done.
    ''' </summary>
    Private Sub VaneselectionBttn_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VaneselectionBttn.CheckedChanged
        If VaneselectionBttn.Checked = True Then
            vaneCurveFlowLabel.Visible = True
            curvedDirInput.Visible = True
            ' Worked case: length 6 and width 4 give +Z/-Z. Length 4 and width 4 is not greater,
            ' so it falls to +X/-X. The first entry is preselected either way.
            If CDbl(crackLength.Text) > CDbl(crackWidth.Text) Then
                curvedDirInput.Items.Clear()
                curvedDirInput.Items.Add("+Z")
                curvedDirInput.Items.Add("-Z")
                curvedDirInput.SelectedIndex = 0
            Else
                curvedDirInput.Items.Clear()
                curvedDirInput.Items.Add("+X")
                curvedDirInput.Items.Add("-X")
                curvedDirInput.SelectedIndex = 0
            End If
        Else
            ' Hiding leaves the old items in the list; they are rebuilt the next time the box is
            ' checked.
            curvedDirInput.Visible = False
            vaneCurveFlowLabel.Visible = False


        End If

    End Sub
    ''' <summary>
    ''' Edit-side vane toggle, active only when an object is selected. Length and width each pass
    ''' through returntofeetindex with their own unit index, so a length in one unit and a width in
    ''' another are compared on one scale.
    ''' </summary>
    Private Sub editVaneCheck_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If editVaneCheck.Checked = True Then
                editvanecurveflowlabel.Visible = True
                editVaneCurveFlow.Visible = True

                ' These are three separate tests rather than ElseIf. For ordinary numbers exactly
                ' one holds, so the list is rebuilt once and one update is sent. Example: length
                ' 10 and width 3 in the same unit offer only +z and -z.
                If returntofeetindex(editCrackLenInput.Text, editCracklenUnit.SelectedIndex) > returntofeetindex(editCrackWidInput.Text, editCrackWidUnit.SelectedIndex) Then
                    editVaneCurveFlow.Items.Clear()
                    editVaneCurveFlow.Items.Add("+z")
                    editVaneCurveFlow.Items.Add("-z")

                    editVaneCurveFlow.SelectedIndex = 0

                    If Not DesignSurface1.SelectedObject Is Nothing Then
                        updateBttn_Click(sender, e)
                    Else
                    End If
                End If

                If returntofeetindex(editCrackLenInput.Text, editCracklenUnit.SelectedIndex) < returntofeetindex(editCrackWidInput.Text, editCrackWidUnit.SelectedIndex) Then
                    editVaneCurveFlow.Items.Clear()
                    editVaneCurveFlow.Items.Add("+x")
                    editVaneCurveFlow.Items.Add("-x")
                    editVaneCurveFlow.SelectedIndex = 0

                    If Not DesignSurface1.SelectedObject Is Nothing Then
                        updateBttn_Click(sender, e)
                    Else
                    End If
                End If

                ' When length equals width, curving along either axis is offered, so all four
                ' directions are listed and +x is preselected.
                If returntofeetindex(editCrackLenInput.Text, editCracklenUnit.SelectedIndex) = returntofeetindex(editCrackWidInput.Text, editCrackWidUnit.SelectedIndex) Then
                    editVaneCurveFlow.Items.Clear()
                    editVaneCurveFlow.Items.Add("+x")
                    editVaneCurveFlow.Items.Add("-x")
                    editVaneCurveFlow.Items.Add("+z")
                    editVaneCurveFlow.Items.Add("-z")
                    editVaneCurveFlow.SelectedIndex = 0

                    If Not DesignSurface1.SelectedObject Is Nothing Then
                        updateBttn_Click(sender, e)
                    Else
                    End If
                End If


            Else
                ' Unchecking hides the direction list and still sends an update, so the unchecked
                ' state reaches the selected object.
                editvanecurveflowlabel.Visible = False
                editVaneCurveFlow.Visible = False

                If Not DesignSurface1.SelectedObject Is Nothing Then
                    updateBttn_Click(sender, e)
                Else
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Create-side toggle: the tile count input is enabled and the adaptive group shown only while
    ''' individual tiles are chosen.
    ''' </summary>
    Private Sub createindividualtile_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles createindividualtile.CheckedChanged

        If createindividualtile.Checked = True Then
            Label120.Enabled = True
            createTileNumber.Enabled = True
            grbAdaptiveTile.Visible = True
        Else
            Label120.Enabled = False
            createTileNumber.Enabled = False
            grbAdaptiveTile.Visible = False
        End If

    End Sub
    ''' <summary>
    ''' Edit-side toggle for per-tile settings on a tile group. Checking copies the first tile's
    ''' settings to every tile; unchecking stores inds = False and rebuilds the group at its current
    ''' position. Both directions read dis_mode1 and dis_mode2. With both at 0, or with dis_mode1 at
    ''' 1, the change applies at once. With dis_mode1 at 0 and dis_mode2 nonzero, the user is asked
    ''' to save first.
    ''' </summary>
    Private Sub editindividualtile_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If editindividualtile.Checked = True Then
            grbAdaptiveTile.Enabled = True
            Label133.Enabled = True
            editTileNumber.Enabled = True
            ' Resetting to index 0 points the per-tile editor at the first tile; this may raise
            ' editTileNumber's own change event.
            editTileNumber.SelectedIndex = 0

            If Not DesignSurface1.SelectedObject Is Nothing Then

                ' Always True in this branch, since the outer test already checked it.
                If editindividualtile.Checked Then
                    Dim a, Result As Integer
                    Dim SelectObject As PriroLio.GraphicObjects.GraphicObject

                    If dis_mode1 = 0 Then
                        If dis_mode2 = 0 Then


                            ' The tile group is selected, held, then deselected while tile 0's
                            ' open area, unit, make and model are loaded into the edit controls.
                            ' This keeps the guarded handlers of those controls from pushing
                            ' values mid-load. The selection is restored afterwards.
                            DesignSurface1.SelectedObject = tileobject(Tile_id).tileGraphicobject
                            SelectObject = DesignSurface1.SelectedObject
                            DesignSurface1.SelectedObject = Nothing
                            editTileopenAreaInput.Text = tileobject(Tile_id).perOpenArea(0)
                            editTileOpenAreaUnit.SelectedIndex = tileobject(Tile_id).perOpenAreaUnit(0)
                            editTileMake.SelectedItem = tileobject(Tile_id).tileMake(0)
                            editTileModel.SelectedItem = tileobject(Tile_id).tileModel(0)
                            DesignSurface1.SelectedObject = SelectObject

                            ' SaveTheScratch and updating_obj run once the controls hold tile 0's
                            ' values and before the per-tile arrays below are rewritten.
                            SaveTheScratch()

                            updating_obj()
                            ' Copies the loaded values into all num entries, so every tile starts
                            ' from tile 0's settings. Example: num = 3 with tile 0 at 25 percent
                            ' open area leaves all three at 25 percent, with tile 0's unit, make
                            ' and model. num = 0 runs no pass.
                            For a = 0 To tileobject(Tile_id).num - 1
                                tileobject(Tile_id).perOpenArea(a) = editTileopenAreaInput.Text
                                tileobject(Tile_id).perOpenAreaUnit(a) = editTileOpenAreaUnit.SelectedIndex
                                tileobject(Tile_id).tileMake(a) = editTileMake.SelectedItem
                                tileobject(Tile_id).tileModel(a) = editTileModel.SelectedItem

                            Next
                            editTileUpdate()

                            ' Refreshes the per-tile editor for the now-uniform group before
                            ' leaving.
                            editTileNumber_SelectedIndexChanged(sender, e)
                            Exit Sub
                        Else
                            ' OK applies the change
                            ' and then opens Save As. Cancel leaves the tile unchanged, returns to
                            ' the room view and sets dis_mode2 to 1.
                            Result = MsgBox("The model is modified, do you want to save the new model?", MsgBoxStyle.OkCancel, "CoolSim")
                            If Result = MsgBoxResult.Ok Then
                                DesignSurface1.SelectedObject = tileobject(Tile_id).tileGraphicobject
                                SelectObject = DesignSurface1.SelectedObject
                                DesignSurface1.SelectedObject = Nothing
                                editTileopenAreaInput.Text = tileobject(Tile_id).perOpenArea(0)
                                editTileOpenAreaUnit.SelectedIndex = tileobject(Tile_id).perOpenAreaUnit(0)
                                editTileMake.SelectedItem = tileobject(Tile_id).tileMake(0)
                                editTileModel.SelectedItem = tileobject(Tile_id).tileModel(0)
                                DesignSurface1.SelectedObject = SelectObject

                                SaveTheScratch()

                                updating_obj()
                                For a = 0 To tileobject(Tile_id).num - 1
                                    tileobject(Tile_id).perOpenArea(a) = editTileopenAreaInput.Text
                                    tileobject(Tile_id).perOpenAreaUnit(a) = editTileOpenAreaUnit.SelectedIndex
                                    tileobject(Tile_id).tileMake(a) = editTileMake.SelectedItem
                                    tileobject(Tile_id).tileModel(a) = editTileModel.SelectedItem

                                Next
                                editTileUpdate()

                                editTileNumber_SelectedIndexChanged(sender, e)


                                ' The modes are set before Save As opens. They stay at 2 and 1
                                ' unless the save changes fname.
                                dis_mode2 = 2
                                dis_mode1 = 1

                                ' fname is remembered so that a changed name after
                                ' saveAsMenu_Click can be detected. Only then are both modes reset
                                ' to 0 and SimName and SimLoc cleared.
                                Dim lastfile As String = fname
                                Me.DesignSurface1.SelectedObject = Nothing
                                saveAsMenu_Click(sender, e)
                                ' The room is reselected and the edit panel hidden whether or not
                                ' the name changed.
                                Me.DesignSurface1.SelectedObject = roomGraphicobject
                                editPanel.Visible = False
                                If Not lastfile = fname Then
                                    dis_mode2 = 0
                                    dis_mode1 = 0
                                    SimUserModule.SimName = ""
                                    SimUserModule.SimLoc = ""

                                End If
                            Else
                                DesignSurface1.SelectedObject = roomGraphicobject
                                editTileTabControl.Visible = False
                                editRoomTabControl.Visible = True
                                editroomupdate()
                                dis_mode2 = 1
                                Exit Sub
                            End If

                        End If

                    End If

                    ' The OK path above does not exit, so this test also runs after it. When fname
                    ' did not change, dis_mode1 is still 1, and the tile settings are loaded and
                    ' copied a second time. When it did change, dis_mode1 is 0 and this block is
                    ' skipped.
                    If dis_mode1 = 1 Then
                        DesignSurface1.SelectedObject = tileobject(Tile_id).tileGraphicobject
                        SelectObject = DesignSurface1.SelectedObject
                        DesignSurface1.SelectedObject = Nothing
                        editTileopenAreaInput.Text = tileobject(Tile_id).perOpenArea(0)
                        editTileOpenAreaUnit.SelectedIndex = tileobject(Tile_id).perOpenAreaUnit(0)
                        editTileMake.SelectedItem = tileobject(Tile_id).tileMake(0)
                        editTileModel.SelectedItem = tileobject(Tile_id).tileModel(0)
                        DesignSurface1.SelectedObject = SelectObject

                        SaveTheScratch()

                        updating_obj()
                        For a = 0 To tileobject(Tile_id).num - 1
                            tileobject(Tile_id).perOpenArea(a) = editTileopenAreaInput.Text
                            tileobject(Tile_id).perOpenAreaUnit(a) = editTileOpenAreaUnit.SelectedIndex
                            tileobject(Tile_id).tileMake(a) = editTileMake.SelectedItem
                            tileobject(Tile_id).tileModel(a) = editTileModel.SelectedItem

                        Next
                        editTileUpdate()

                        editTileNumber_SelectedIndexChanged(sender, e)
                    End If
                End If

            Else
            End If
        Else
            ' Unchecking follows the same mode logic as checking, but it only stores the flag and
            ' rebuilds the group.
            If Not DesignSurface1.SelectedObject Is Nothing Then

                If dis_mode1 = 0 Then
                    If dis_mode2 = 0 Then
                        Label133.Enabled = False
                        grbAdaptiveTile.Enabled = False
                        editTileNumber.Enabled = False
                        ' Writes the checkbox state, always False in this branch, into the tile's
                        ' inds field.
                        tileobject(Tile_id).inds = editindividualtile.Checked

                        Dim xmid1 As Double
                        Dim ymid1 As Double

                        ' The group's X and Y are read before SaveTheScratch, so recenttileupdate
                        ' receives the position the group had when the box was cleared.
                        xmid1 = tileobject(Tile_id).tileGraphicobject.X
                        ymid1 = tileobject(Tile_id).tileGraphicobject.Y

                        SaveTheScratch()
                        recenttileupdate(xmid1, ymid1)
                        ' Leaving here skips the chkAdaptiveTile reset at the end of this branch.
                        Exit Sub
                    Else
                        Dim Result As Integer
                        Result = MsgBox("The model is modified, do you want to save the new model?", MsgBoxStyle.OkCancel, "CoolSim")
                        If Result = MsgBoxResult.Ok Then
                            Label133.Enabled = False
                            grbAdaptiveTile.Enabled = False
                            editTileNumber.Enabled = False
                            tileobject(Tile_id).inds = editindividualtile.Checked

                            Dim xmid1 As Double
                            Dim ymid1 As Double

                            xmid1 = tileobject(Tile_id).tileGraphicobject.X
                            ymid1 = tileobject(Tile_id).tileGraphicobject.Y

                            SaveTheScratch()
                            recenttileupdate(xmid1, ymid1)

                            ' As in the checked branch, the modes are set to 2 and 1 before Save
                            ' As. They are reset to 0, and the simulation name and location
                            ' cleared, only when fname changes.
                            dis_mode2 = 2
                            dis_mode1 = 1

                            Dim lastfile As String = fname
                            Me.DesignSurface1.SelectedObject = Nothing
                            saveAsMenu_Click(sender, e)
                            Me.DesignSurface1.SelectedObject = roomGraphicobject
                            editPanel.Visible = False
                            If Not lastfile = fname Then
                                dis_mode2 = 0
                                dis_mode1 = 0
                                SimUserModule.SimName = ""
                                SimUserModule.SimLoc = ""

                            End If
                        Else
                            DesignSurface1.SelectedObject = roomGraphicobject
                            editTileTabControl.Visible = False
                            editRoomTabControl.Visible = True
                            editroomupdate()
                            dis_mode2 = 1
                            Exit Sub

                        End If
                    End If
                End If

                ' As above, this also runs after the OK path when fname did not change, repeating
                ' the flag write and the rebuild.
                If dis_mode1 = 1 Then
                    Label133.Enabled = False
                    grbAdaptiveTile.Enabled = False
                    editTileNumber.Enabled = False
                    tileobject(Tile_id).inds = editindividualtile.Checked

                    Dim xmid1 As Double
                    Dim ymid1 As Double

                    xmid1 = tileobject(Tile_id).tileGraphicobject.X
                    ymid1 = tileobject(Tile_id).tileGraphicobject.Y

                    SaveTheScratch()
                    recenttileupdate(xmid1, ymid1)
                End If

            End If

            ' Reached only on paths that do not exit early. The direct path with both modes at 0
            ' and the Cancel path leave chkAdaptiveTile as it was. Within this branch the test
            ' always holds.
            If editindividualtile.Checked = False Then
                chkAdaptiveTile.Checked = False
            End If
        End If



    End Sub
    ''' <summary>
    ''' Each create-side color button holds the chosen color in its own BackColor; Cancel keeps the
    ''' previous color.
    ''' </summary>
    Private Sub createBaffleColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles createBaffleColor.Click
        Dim dlgColor As New ColorDialog
        If dlgColor.ShowDialog() = DialogResult.OK Then
            createBaffleColor.BackColor = dlgColor.Color
        End If
    End Sub
    Private Sub createBlockColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles createBlockColor.Click
        Dim DlgColor As New ColorDialog
        If DlgColor.ShowDialog() = DialogResult.OK Then
            createBlockColor.BackColor = DlgColor.Color
        End If

    End Sub
    ''' <summary>
    ''' Has no Handles clause. It writes to RackColor rather than to a button of its own name, and
    ''' takes the dialog's Color without testing the dialog result.
    ''' </summary>
    Private Sub createRackColor_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim DlgColor As New ColorDialog
        DlgColor.ShowDialog()
        RackColor.BackColor = DlgColor.Color
    End Sub
    Private Sub createTileColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles createTileColor.Click
        Dim DlgColor As New ColorDialog
        If DlgColor.ShowDialog() = DialogResult.OK Then
            createTileColor.BackColor = DlgColor.Color
        End If

    End Sub
    Private Sub createCrackColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles createCrackColor.Click
        Dim DlgColor As New ColorDialog
        If DlgColor.ShowDialog() = DialogResult.OK Then
            createCrackColor.BackColor = DlgColor.Color
        End If

    End Sub
    Private Sub createroomColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles createroomColor.Click
        Dim dlgColor As New ColorDialog
        If (dlgColor.ShowDialog() = DialogResult.OK) Then
            createroomColor.BackColor = dlgColor.Color
        End If
    End Sub
    ''' <summary>
    ''' Edit-side color buttons open the dialog only while an object is selected. On OK they store
    ''' the color in the button and push it with updateBttn_Click; Cancel changes nothing.
    ''' </summary>
    Private Sub editBaffleColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles editBaffleColor.Click
        Dim dlgColor As New ColorDialog
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If (dlgColor.ShowDialog() = DialogResult.OK) Then
                editBaffleColor.BackColor = dlgColor.Color
                updateBttn_Click(sender, e)
            Else
            End If
        End If
    End Sub
    ''' <summary>
    ''' The room applies its color through roomUpdate instead of updateBttn_Click.
    ''' </summary>
    Private Sub editRoomColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles editRoomColor.Click
        Dim dlgColor As New ColorDialog
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If (dlgColor.ShowDialog() = DialogResult.OK) Then
                editRoomColor.BackColor = dlgColor.Color
                roomUpdate()
            Else
                Exit Sub
            End If
        End If

    End Sub
    Private Sub editCrackColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles editCrackColor.Click
        Dim dlgColor As New ColorDialog
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If (dlgColor.ShowDialog() = DialogResult.OK) Then
                editCrackColor.BackColor = dlgColor.Color
                updateBttn_Click(sender, e)
            Else
                Exit Sub
            End If
        Else
            Exit Sub
        End If

    End Sub
    Private Sub editTileColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles editTileColor.Click
        Dim dlgColor As New ColorDialog
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If (dlgColor.ShowDialog() = DialogResult.OK) Then
                editTileColor.BackColor = dlgColor.Color
                updateBttn_Click(sender, e)
            Else

            End If
        Else

        End If
    End Sub
    Private Sub editcableColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles editCableColor.Click
        Dim dlgColor As New ColorDialog
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If (dlgColor.ShowDialog() = DialogResult.OK) Then
                editCableColor.BackColor = dlgColor.Color
                updateBttn_Click(sender, e)
            Else

            End If
        Else

        End If
    End Sub
    Private Sub editRackColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles editRackColor.Click
        Dim dlgColor As New ColorDialog
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If (dlgColor.ShowDialog() = DialogResult.OK) Then
                editRackColor.BackColor = dlgColor.Color
                updateBttn_Click(sender, e)
            End If

        End If

    End Sub
    Private Sub editBlockColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles editBlockColor.Click
        Dim dlgColor As New ColorDialog
        If Not DesignSurface1.SelectedObject Is Nothing Then
            If (dlgColor.ShowDialog() = DialogResult.OK) Then
                editBlockColor.BackColor = dlgColor.Color
                updateBttn_Click(sender, e)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Only shows a message box.
    ''' </summary>
    Private Sub bcgridDefault_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        MsgBox("Under Development")
    End Sub
    ''' <summary>
    ''' With no room yet, opens the create form on the room tab and hides the other create tabs.
    ''' Once a room exists, it opens the room in the edit form instead and clears Label70's prompt
    ''' and border.
    ''' </summary>
    Private Sub createRoom_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles createRoom.Click
        If room_count = 0 Then
            createPanel.Visible = True
            roomTabcontrol.Visible = True

            objTypesCreate.SelectedItem = "ROOM"
            cracktabcontrol.Visible = False
            RackTabcontrol.Visible = False
            Tilestabcontrol.Visible = False
            obstructtabcontrol.Visible = False
            baffletabcontrol.Visible = False

        Else


            createPanel.Visible = False
            editPanel.Visible = True
            editRoomTabControl.Visible = True
            editobjTypeInput.SelectedItem = "ROOM"
            Label70.Text = ""
            Label70.BorderStyle = Windows.Forms.BorderStyle.None
            editCrackTabControl.Visible = False
            editRackTabControl.Visible = False

            editTileTabControl.Visible = False
            editblockTabControl.Visible = False
            editbaffleTabControl.Visible = False

        End If


    End Sub
    ''' <summary>
    ''' Runs only while testing is True. The room check either shows the CRAC create tab or warns
    ''' that a room is needed. Either way, the handler then hides the create panel and opens the
    ''' CRAC edit tab, so the edit form is what stays visible.
    ''' </summary>
    Private Sub createCrac_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles createCrac.Click
        If testing = True Then
            If room_count > 0 Then
                createPanel.Visible = True
                roomTabcontrol.Visible = False
                DesignSurface1.SelectedObject = Nothing


                objTypesCreate.SelectedItem = "CRAC"
                cracktabcontrol.Visible = True

                RackTabcontrol.Visible = False
                Tilestabcontrol.Visible = False
                obstructtabcontrol.Visible = False
                baffletabcontrol.Visible = False


            Else
                MsgBox("Create the Room first")
            End If

            createPanel.Visible = False
            editPanel.Visible = True
            editRoomTabControl.Visible = False
            editCrackTabControl.Visible = True
            editRackTabControl.Visible = False
            editTileTabControl.Visible = False
            editblockTabControl.Visible = False
            editbaffleTabControl.Visible = False
            editobjTypeInput.SelectedItem = "CRAC"

            Label70.Text = "Select CRAC from List below or adjacent Graphics Window"
            ' The CRAC and rack handlers end with this message box; the tile, block and baffle
            ' handlers do not.
            MsgBox("Choose the mode to Create")
        End If
    End Sub
    ''' <summary>
    ''' Same two-step pattern as createCrac_Click, for a row of racks. editRoomTabControl keeps its
    ''' visibility here, while the CRAC handler hides it.
    ''' </summary>
    Private Sub createRack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles createRack.Click
        If testing = True Then
            If room_count > 0 Then
                createPanel.Visible = True
                roomTabcontrol.Visible = False
                cracktabcontrol.Visible = False
                RackTabcontrol.Visible = True

                Tilestabcontrol.Visible = False
                obstructtabcontrol.Visible = False
                baffletabcontrol.Visible = False

                objTypesCreate.SelectedItem = "ROW OF RACK"

            Else
                MsgBox("Create the Room first")
            End If

            createPanel.Visible = False
            editPanel.Visible = True
            editRackTabControl.Visible = True
            editCrackTabControl.Visible = False
            editRackTabControl.Visible = True
            editTileTabControl.Visible = False
            editblockTabControl.Visible = False
            editbaffleTabControl.Visible = False
            editobjTypeInput.SelectedItem = "ROW OF RACK"
            Label70.Text = "Select Rack from List below or adjacent Graphics Window"
            MsgBox("Choose the mode to Create")
        End If
    End Sub
    ''' <summary>
    ''' Same pattern for vent tiles, without the closing message box.
    ''' </summary>
    Private Sub createTiles_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles createTiles.Click

        If testing = True Then
            If room_count > 0 Then
                createPanel.Visible = True
                roomTabcontrol.Visible = False
                cracktabcontrol.Visible = False
                RackTabcontrol.Visible = False
                Tilestabcontrol.Visible = True
                obstructtabcontrol.Visible = False
                baffletabcontrol.Visible = False

                objTypesCreate.SelectedItem = "VENT TILES"


            Else
                MsgBox("Create the Room first")
            End If

            createPanel.Visible = False
            editPanel.Visible = True
            editRackTabControl.Visible = False
            editCrackTabControl.Visible = False
            editTileTabControl.Visible = True
            editblockTabControl.Visible = False
            editbaffleTabControl.Visible = False
            editobjTypeInput.SelectedItem = "VENT TILES"
            Label70.Text = "Select Tile from List below or adjacent Graphics Window"
        End If
    End Sub
    ''' <summary>
    ''' Same pattern for blocks, using the obstruction tab on the create side.
    ''' </summary>
    Private Sub createBlock_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles createBlock.Click
        If testing = True Then
            If room_count > 0 Then

                createPanel.Visible = True
                roomTabcontrol.Visible = False
                cracktabcontrol.Visible = False
                RackTabcontrol.Visible = False
                Tilestabcontrol.Visible = False
                obstructtabcontrol.Visible = True
                baffletabcontrol.Visible = False
                objTypesCreate.SelectedItem = "BLOCKS"

            Else
                MsgBox("Create the Room first")
            End If

            createPanel.Visible = False
            editPanel.Visible = True
            editRackTabControl.Visible = False
            editCrackTabControl.Visible = False
            editTileTabControl.Visible = False
            editblockTabControl.Visible = True
            editbaffleTabControl.Visible = False
            editobjTypeInput.SelectedItem = "BLOCKS"
            Label70.Text = "Select Block from List below or adjacent Graphics Window"
        End If
    End Sub
    ''' <summary>
    ''' Same pattern for baffles.
    ''' </summary>
    Private Sub createBaffle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles createBaffle.Click
        If testing = True Then
            If room_count > 0 Then

                createPanel.Visible = True
                roomTabcontrol.Visible = False
                cracktabcontrol.Visible = False
                RackTabcontrol.Visible = False
                Tilestabcontrol.Visible = False
                obstructtabcontrol.Visible = False
                baffletabcontrol.Visible = True
                objTypesCreate.SelectedItem = "BAFFLES"

            Else
                MsgBox("Create the Room first")
            End If

            createPanel.Visible = False
            editPanel.Visible = True
            editRackTabControl.Visible = False
            editCrackTabControl.Visible = False
            editTileTabControl.Visible = False
            editblockTabControl.Visible = False
            editbaffleTabControl.Visible = True
            editobjTypeInput.SelectedItem = "BAFFLES"
            Label70.Text = "Select Baffle from List below or adjacent Graphics Window"
        End If
    End Sub
    ''' <summary>
    ''' Only shows a message box.
    ''' </summary>
    Private Sub existBttn_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        MsgBox("Under Development!!")
    End Sub
    Private Sub quitBttn_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub
    ''' <summary>
    ''' Only shows a message box; the run panel itself is opened by runMenu_Click.
    ''' </summary>
    Private Sub runBttn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        MsgBox("Under Development!!")

    End Sub
End Class
