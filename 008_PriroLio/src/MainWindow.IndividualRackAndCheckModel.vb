' Handles the property-panel events for a rack that can be edited as separate slots. It also
' converts a rack's air-flow value between CFM and m^3/s, switches the fan of a selected object on
' or off, and runs the model intersection check. The per-slot values live in parallel arrays on
' rackObject(Rack_id), indexed from 0 to num - 1 and mirrored in the edit fields.
' DesignSurface1.SelectedObject doubles as a guard: handlers clear it before filling fields and
' restore it afterwards, so field handlers that test it skip their conversions.
' ModeModule.dis_mode1 and dis_mode2 decide whether a change applies at once or first asks to save
' the model under a new name. Option Strict Off lets field text be multiplied by numbers and
' stored in numeric fields through implicit conversion.
Option Strict Off

Imports PriroLio.MainWindow.Rack
Imports System.Data.OleDb

Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Math
Imports System.Threading.Thread

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    'values for Objects
    'rack

    Private Sub editindividualRack_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editindividualRack.CheckedChanged
        ' Checking turns the rack into separately editable slots: every slot is filled with the
        ' values of slot 0, then the slot chosen in editRackNumber is loaded. Unchecking stores
        ' the flag and hands the rack's position to recentrackupdate.
        If editindividualRack.Checked Then
            Label168.Enabled = True
            editRackNumber.Enabled = True
            ' Slot 0 is the first slot to edit. WinForms raises SelectedIndexChanged only when the
            ' index actually changes, which is one reason the slot handler is also called
            ' explicitly further down.
            editRackNumber.SelectedIndex = 0
            If DesignSurface1.SelectedObject IsNot Nothing Then 'check the selected object
                ' When dis_mode1 and dis_mode2 are both 0, the change applies at once. A nonzero
                ' dis_mode2 first asks whether to save the model as a new file.
                If ModeModule.dis_mode1 = 0 Then '1st design mode (check the second mode to confirm 1st mode)
                    If ModeModule.dis_mode2 = 0 Then '2nd design mode
                        If editindividualRack.Checked Then
                            ' The rack graphic is selected and remembered, then the selection is
                            ' cleared. With nothing selected, setting the unit combo boxes below
                            ' only rounds the shown text in
                            ' editRackAirFlowUnit_SelectedIndexChanged instead of converting it.
                            DesignSurface1.SelectedObject = rackObject(Rack_id).rackGraphicobject
                            Dim r1 As GraphicObjects.GraphicObject
                            r1 = DesignSurface1.SelectedObject
                            DesignSurface1.SelectedObject = Nothing
                            ' Slot 0 is the source: its values fill the fields and are then copied
                            ' to every slot, so all slots start equal. Example: with num = 3 and
                            ' flowRate(0) = 500, slots 1 and 2 also get 500 and the same unit.
                            editRackAirFlowInput.Text = rackObject(Rack_id).flowRate(0)
                            editRackAirFlowUnit.SelectedIndex = rackObject(Rack_id).flowRateUnit(0)
                            editRackThermalCond.SelectedIndex = rackObject(Rack_id).thermalCond
                            editRackHeatLoadInput.Text = rackObject(Rack_id).heatload(0)
                            editRackHeatLoadUnit.SelectedIndex = rackObject(Rack_id).heatloadunit(0)
                            editRackExpectRise.Text = rackObject(Rack_id).expectrise(0)
                            editRackExpectRiseUnit.SelectedIndex = rackObject(Rack_id).expectriseunit(0)
                            editRackTempRiseInput.Text = rackObject(Rack_id).tempRise(0)
                            editRackTempRiseUnit.SelectedIndex = rackObject(Rack_id).tempRiseunit(0)
                            ' The selection is restored before the snapshot and the object update,
                            ' so both act with the rack graphic selected.
                            DesignSurface1.SelectedObject = r1
                            SaveTheScratch()
                            updating_obj()


                            ' The loop writes the field text back into the numeric arrays.
                            ' thermalCond is one value per rack and gets the same value on every
                            ' pass.
                            Dim n As Integer
                            For n = 0 To rackObject(Rack_id).num - 1
                                rackObject(Rack_id).flowRate(n) = editRackAirFlowInput.Text
                                rackObject(Rack_id).flowRateUnit(n) = editRackAirFlowUnit.SelectedIndex
                                rackObject(Rack_id).thermalCond = editRackThermalCond.SelectedIndex
                                rackObject(Rack_id).heatload(n) = editRackHeatLoadInput.Text
                                rackObject(Rack_id).heatloadunit(n) = editRackHeatLoadUnit.SelectedIndex
                                rackObject(Rack_id).tempRise(n) = editRackTempRiseInput.Text
                                rackObject(Rack_id).tempRiseunit(n) = editRackTempRiseUnit.SelectedIndex
                                rackObject(Rack_id).expectrise(n) = editRackExpectRise.Text
                                rackObject(Rack_id).expectriseunit(n) = editRackExpectRiseUnit.SelectedIndex
                            Next
                            ' Draws the highlight for the chosen slot and reloads the fields from
                            ' that slot's array entries.
                            editRackNumber_SelectedIndexChanged(sender, e)
                        End If
                        ' Leaving here keeps the dis_mode1 = 1 block below from applying the same
                        ' set-up a second time.
                        Exit Sub
                    Else
                        Dim modemsg1 As New MsgBoxResult
                        ' Only Ok applies the change and starts the save-as step.
                        modemsg1 = MsgBox("The model is modified, do you want to save the new model?", MsgBoxStyle.OkCancel, "CoolSim")

                        ' Cancel or closing the box takes the other
                        ' path.
                        If modemsg1 = MsgBoxResult.Ok Then 'for ok

                            If editindividualRack.Checked Then
                                DesignSurface1.SelectedObject = rackObject(Rack_id).rackGraphicobject
                                Dim r1 As GraphicObjects.GraphicObject
                                r1 = DesignSurface1.SelectedObject
                                DesignSurface1.SelectedObject = Nothing
                                editRackAirFlowInput.Text = rackObject(Rack_id).flowRate(0)
                                editRackAirFlowUnit.SelectedIndex = rackObject(Rack_id).flowRateUnit(0)
                                editRackThermalCond.SelectedIndex = rackObject(Rack_id).thermalCond
                                editRackHeatLoadInput.Text = rackObject(Rack_id).heatload(0)
                                editRackHeatLoadUnit.SelectedIndex = rackObject(Rack_id).heatloadunit(0)
                                editRackTempRiseInput.Text = rackObject(Rack_id).tempRise(0)
                                editRackTempRiseUnit.SelectedIndex = rackObject(Rack_id).tempRiseunit(0)
                                editRackExpectRise.Text = rackObject(Rack_id).expectrise(0)
                                editRackExpectRiseUnit.SelectedIndex = rackObject(Rack_id).expectriseunit(0)

                                DesignSurface1.SelectedObject = r1
                                SaveTheScratch()
                                updating_obj()
                                Dim m As Integer
                                For m = 0 To rackObject(Rack_id).num - 1
                                    rackObject(Rack_id).flowRate(m) = editRackAirFlowInput.Text
                                    rackObject(Rack_id).flowRateUnit(m) = editRackAirFlowUnit.SelectedIndex
                                    rackObject(Rack_id).thermalCond = editRackThermalCond.SelectedIndex
                                    rackObject(Rack_id).heatload(m) = editRackHeatLoadInput.Text
                                    rackObject(Rack_id).heatloadunit(m) = editRackHeatLoadUnit.SelectedIndex
                                    rackObject(Rack_id).tempRise(m) = editRackTempRiseInput.Text
                                    rackObject(Rack_id).tempRiseunit(m) = editRackTempRiseUnit.SelectedIndex
                                    rackObject(Rack_id).expectrise(m) = editRackExpectRise.Text
                                    rackObject(Rack_id).expectriseunit(m) = editRackExpectRiseUnit.SelectedIndex
                                Next
                                editRackNumber_SelectedIndexChanged(sender, e)
                            End If

                            ' The modes are set to 1 and 2 before saveAsMenu_Click runs. fname is
                            ' captured first so that a change of file name after the save can be
                            ' detected.
                            ModeModule.dis_mode2 = 2
                            ModeModule.dis_mode1 = 1
                            Dim strfname As String = fname
                            DesignSurface1.SelectedObject = Nothing
                            SimName = ""
                            SimLoc = ""
                            saveAsMenu_Click(sender, e)
                            ' After the save, the room becomes the selection, and only the room
                            ' tab stays visible, so the panel matches that selection.
                            DesignSurface1.SelectedObject = roomGraphicobject
                            editCrackTabControl.Visible = False
                            editblockTabControl.Visible = False
                            editbaffleTabControl.Visible = False
                            editTileTabControl.Visible = False
                            editRackTabControl.Visible = False
                            editCableTabcontrol.Visible = False
                            editRoomTabControl.Visible = True
                            editroomupdate()
                            editPanel.Visible = False
                            Dim strfname2 As String = fname
                            ' A different fname means the save produced a new file, so both modes
                            ' return to 0. If fname is unchanged, dis_mode1 stays 1, and the block
                            ' below reselects the rack and loads and copies the slot values once
                            ' more.
                            If strfname <> strfname2 Then
                                ModeModule.dis_mode2 = 0
                                ModeModule.dis_mode1 = 0
                                SimName = ""
                                SimLoc = ""

                            End If

                        Else 'for cancel
                            ' Cancel moves the selection to the room and sets dis_mode2 to 1, so
                            ' the next edit in this mode prompts again.
                            DesignSurface1.SelectedObject = roomGraphicobject
                            editCrackTabControl.Visible = False
                            editblockTabControl.Visible = False
                            editbaffleTabControl.Visible = False
                            editTileTabControl.Visible = False
                            editRackTabControl.Visible = False
                            editCableTabcontrol.Visible = False
                            editRoomTabControl.Visible = True
                            editroomupdate()
                            ModeModule.dis_mode2 = 1
                            Exit Sub
                        End If

                    End If
                End If
                ' dis_mode1 = 1 applies the same slot set-up without asking. This block is also
                ' reached after an Ok above when the file name did not change.
                If ModeModule.dis_mode1 = 1 Then '2nd design mode


                    ' The same clear-fill-restore order as in the first mode keeps the unit
                    ' handler from converting the values while slot 0 is loaded.
                    If editindividualRack.Checked Then
                        DesignSurface1.SelectedObject = rackObject(Rack_id).rackGraphicobject
                        Dim r1 As GraphicObjects.GraphicObject
                        r1 = DesignSurface1.SelectedObject
                        DesignSurface1.SelectedObject = Nothing
                        editRackAirFlowInput.Text = rackObject(Rack_id).flowRate(0)
                        editRackAirFlowUnit.SelectedIndex = rackObject(Rack_id).flowRateUnit(0)
                        editRackThermalCond.SelectedIndex = rackObject(Rack_id).thermalCond
                        editRackHeatLoadInput.Text = rackObject(Rack_id).heatload(0)
                        editRackHeatLoadUnit.SelectedIndex = rackObject(Rack_id).heatloadunit(0)
                        editRackTempRiseInput.Text = rackObject(Rack_id).tempRise(0)
                        editRackTempRiseUnit.SelectedIndex = rackObject(Rack_id).tempRiseunit(0)
                        editRackExpectRise.Text = rackObject(Rack_id).expectrise(0)
                        editRackExpectRiseUnit.SelectedIndex = rackObject(Rack_id).expectriseunit(0)

                        DesignSurface1.SelectedObject = r1
                        SaveTheScratch()
                        updating_obj()
                        Dim m As Integer
                        For m = 0 To rackObject(Rack_id).num - 1
                            rackObject(Rack_id).flowRate(m) = editRackAirFlowInput.Text
                            rackObject(Rack_id).flowRateUnit(m) = editRackAirFlowUnit.SelectedIndex
                            rackObject(Rack_id).thermalCond = editRackThermalCond.SelectedIndex
                            rackObject(Rack_id).heatload(m) = editRackHeatLoadInput.Text
                            rackObject(Rack_id).heatloadunit(m) = editRackHeatLoadUnit.SelectedIndex
                            rackObject(Rack_id).tempRise(m) = editRackTempRiseInput.Text
                            rackObject(Rack_id).tempRiseunit(m) = editRackTempRiseUnit.SelectedIndex
                            rackObject(Rack_id).expectrise(m) = editRackExpectRise.Text
                            rackObject(Rack_id).expectriseunit(m) = editRackExpectRiseUnit.SelectedIndex
                        Next
                        editRackNumber_SelectedIndexChanged(sender, e)
                    End If
                End If
            End If
        Else

            ' Unchecking follows the same mode rules as checking. Instead of copying values, it
            ' stores the flag in inds and passes the rack's position to recentrackupdate.
            If DesignSurface1.SelectedObject IsNot Nothing Then 'check the selected object
                If ModeModule.dis_mode1 = 0 Then '1st design mode (check the second mode to confirm 1st mode)
                    If ModeModule.dis_mode2 = 0 Then '2nd design mode

                        ' The slot selector and its label are disabled, since the rack is now
                        ' edited as a whole.
                        Label168.Enabled = False
                        editRackNumber.Enabled = False

                        rackObject(Rack_id).inds = editindividualRack.Checked
                        ' X and Y are read from the rack graphic before the snapshot and handed to
                        ' recentrackupdate after it, together with the flag stored just above.
                        Dim xtemp As Double = rackObject(Rack_id).rackGraphicobject.X
                        Dim ytemp As Double = rackObject(Rack_id).rackGraphicobject.Y
                        SaveTheScratch()


                        recentrackupdate(xtemp, ytemp)
                        Exit Sub

                    Else
                        Dim modemsg1 As New MsgBoxResult
                        ' Same prompt as in the checked branch: Ok applies the change, saves as a
                        ' new file and resets the modes only if fname changed.
                        modemsg1 = MsgBox("The model is modified, do you want to save the new model?", MsgBoxStyle.OkCancel, "CoolSim")
                        If modemsg1 = MsgBoxResult.Ok Then 'for ok

                            Label168.Enabled = False
                            editRackNumber.Enabled = False

                            rackObject(Rack_id).inds = editindividualRack.Checked
                            Dim xtemp As Double = rackObject(Rack_id).rackGraphicobject.X
                            Dim ytemp As Double = rackObject(Rack_id).rackGraphicobject.Y
                            SaveTheScratch()
                            recentrackupdate(xtemp, ytemp)

                            ' As above, an unchanged fname leaves dis_mode1 at 1, so the block at
                            ' the end of the handler stores the flag and calls recentrackupdate
                            ' again.
                            ModeModule.dis_mode2 = 2
                            ModeModule.dis_mode1 = 1
                            Dim strfname As String = fname
                            DesignSurface1.SelectedObject = Nothing
                            SimName = ""
                            SimLoc = ""
                            saveAsMenu_Click(sender, e)
                            DesignSurface1.SelectedObject = roomGraphicobject
                            editCrackTabControl.Visible = False
                            editblockTabControl.Visible = False
                            editbaffleTabControl.Visible = False
                            editTileTabControl.Visible = False
                            editRackTabControl.Visible = False
                            editCableTabcontrol.Visible = False
                            editRoomTabControl.Visible = True
                            editroomupdate()
                            editPanel.Visible = False
                            Dim strfname2 As String = fname
                            If strfname <> strfname2 Then
                                ModeModule.dis_mode2 = 0
                                ModeModule.dis_mode1 = 0
                                SimName = ""
                                SimLoc = ""

                            End If

                        Else 'for cancel
                            ' Cancel returns the selection to the room and keeps dis_mode2 at 1,
                            ' so the next edit asks again.
                            DesignSurface1.SelectedObject = roomGraphicobject
                            editCrackTabControl.Visible = False
                            editblockTabControl.Visible = False
                            editbaffleTabControl.Visible = False
                            editTileTabControl.Visible = False
                            editRackTabControl.Visible = False
                            editCableTabcontrol.Visible = False
                            editRoomTabControl.Visible = True
                            editroomupdate()
                            ModeModule.dis_mode2 = 1
                            Exit Sub
                        End If

                    End If
                End If
                ' With dis_mode1 = 1, the flag is stored and recentrackupdate runs without a
                ' prompt.
                If ModeModule.dis_mode1 = 1 Then '2nd design mode
                    Label168.Enabled = False
                    editRackNumber.Enabled = False

                    rackObject(Rack_id).inds = editindividualRack.Checked
                    Dim xtemp As Double = rackObject(Rack_id).rackGraphicobject.X
                    Dim ytemp As Double = rackObject(Rack_id).rackGraphicobject.Y
                    SaveTheScratch()
                    recentrackupdate(xtemp, ytemp)

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows one slot of a rack split into num equal parts. It removes both dummy objects, works
    ''' out the slot's rectangle inside the selected rack, passes it to drawRack and loads that
    ''' slot's values into the fields.
    ''' </summary>
    Private Sub editRackNumber_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editRackNumber.SelectedIndexChanged
        Dim s As Integer
        s = editRackNumber.SelectedIndex
        Dim x1 As Double
        Dim y1 As Double
        ' Both dummies are deleted first, so objects left from an earlier slot do not stay on the
        ' surface.
        If dummyrack1 IsNot Nothing Then
            DesignSurface1.DeleteObject(dummyrack1)
            dummyrack1 = Nothing
        End If
        If dummyrack2 IsNot Nothing Then
            DesignSurface1.DeleteObject(dummyrack2)
            dummyrack2 = Nothing
        End If

        If DesignSurface1.SelectedObject IsNot Nothing Then 'check the selected object
            ' Without the checkbox, only the dummies are removed and nothing new is drawn.
            If editindividualRack.Checked Then  'check if the object inds checkbox is checked.

                x1 = DesignSurface1.SelectedObject.X 'get the X value of selected object
                y1 = DesignSurface1.SelectedObject.Y 'get the Y vlaue of selected object
                Dim w1 = DesignSurface1.SelectedObject.Width 'get the Width value of selected object
                Dim h1 = DesignSurface1.SelectedObject.Height 'get the height value of selected object
                ' rackAlign 0 splits the width; any other value splits the height. Example: X =
                ' 10, Width = 8, num = 4 and s = 2 give w1 = 2 and x1 = 10 + 2 * 2 = 14, so the
                ' slot spans 14 to 16 at full height.
                If rackObject(Rack_id).rackAlign = 0 Then  'check the tiling attribute of selected object, 0 represents  lengthwisetile and width devided by dsr number
                    w1 = DesignSurface1.SelectedObject.Width / rackObject(Rack_id).num
                    x1 = x1 + (s * w1)
                Else                                 'if selected objects tiling is widthwise. then Y value changes due to widthwisetile and  height ==> objects height devided by dsr tiles number
                    h1 = DesignSurface1.SelectedObject.Height / rackObject(Rack_id).num
                    y1 = y1 + (s * h1)
                End If
                drawRack(x1, y1, w1, h1)    'draw new Rack with new X and Y values.
                ' s picks the entry of each array, so it must lie in 0 to num - 1 for these reads
                ' to stay in range.
                editRackAirFlowInput.Text = rackObject(Rack_id).flowRate(s)
                editRackAirFlowUnit.SelectedIndex = rackObject(Rack_id).flowRateUnit(s)
                editRackThermalCond.SelectedIndex = rackObject(Rack_id).thermalCond
                editRackHeatLoadInput.Text = rackObject(Rack_id).heatload(s)
                editRackHeatLoadUnit.SelectedIndex = rackObject(Rack_id).heatloadunit(s)
                editRackTempRiseInput.Text = rackObject(Rack_id).tempRise(s)
                editRackTempRiseUnit.SelectedIndex = rackObject(Rack_id).tempRiseunit(s)
                editRackExpectRise.Text = rackObject(Rack_id).expectrise(s)
                editRackExpectRiseUnit.SelectedIndex = rackObject(Rack_id).expectriseunit(s)

            End If
        End If

    End Sub

    ''' <summary>
    ''' When the unit changes, converts the shown air-flow value from the unit stored for the slot
    ''' to the one now chosen. It then saves the result to that slot or, for an undivided rack, to
    ''' every slot.
    ''' </summary>
    Private Sub editRackAirFlowUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editRackAirFlowUnit.SelectedIndexChanged
        Dim s As Integer
        ' Non-numeric or empty text stops here, before both the conversion and the final rounding.
        If Not IsNumeric(editRackAirFlowInput.Text) Then Exit Sub
        If DesignSurface1.SelectedObject IsNot Nothing Then
            ' s is the newly chosen unit: 0 is CFM and 1 is m^3/s, as the Case comments state.
            s = editRackAirFlowUnit.SelectedIndex

            ' st stays 0 unless inds is set, so an undivided rack reads and compares the unit of
            ' slot 0.
            Dim st As Integer
            If rackObject(Rack_id).inds Then
                st = editRackNumber.SelectedIndex
            End If

            ' The stored unit tells which unit the shown text is in, and the factor maps it to the
            ' chosen unit. Example: 1 shown in m^3/s, then CFM chosen, gives 1 * 2118.88 =
            ' 2118.88, stored with unit 0. Going back, 2118.88 * 0.000471947... is about 1 and
            ' rounds to 1.
            Select Case s
                Case 0 'Select CFM 
                    ' Same unit: the factor 1 leaves the value as it is, but the text and the
                    ' arrays are still rewritten.
                    If rackObject(Rack_id).flowRateUnit(st) = 0 Then 'shows the Input is in same as chage (current CFM and change to m^3/s)
                        editRackAirFlowInput.Text = editRackAirFlowInput.Text * 1
                        If rackObject(Rack_id).inds Then
                            rackObject(Rack_id).flowRateUnit(st) = 0
                            rackObject(Rack_id).flowRate(st) = editRackAirFlowInput.Text
                        Else
                            ' An undivided rack keeps one value, so every slot gets the same value
                            ' and unit.
                            Dim n As Integer
                            For n = 0 To rackObject(Rack_id).num - 1
                                rackObject(Rack_id).flowRate(n) = editRackAirFlowInput.Text
                                rackObject(Rack_id).flowRateUnit(n) = 0
                            Next
                        End If
                    End If
                    ' This check is a separate If, not an ElseIf, so it sees the unit as the block
                    ' above left it. That block keeps 0 as 0, so this one runs only when the
                    ' stored unit started as 1.
                    If rackObject(Rack_id).flowRateUnit(st) = 1 Then 'shows the input is in otherUnit and changes to current unit
                        editRackAirFlowInput.Text = editRackAirFlowInput.Text * 2118.88
                        If rackObject(Rack_id).inds Then
                            rackObject(Rack_id).flowRateUnit(st) = 0
                            rackObject(Rack_id).flowRate(st) = editRackAirFlowInput.Text
                        Else
                            Dim n As Integer
                            For n = 0 To rackObject(Rack_id).num - 1
                                rackObject(Rack_id).flowRate(n) = editRackAirFlowInput.Text
                                rackObject(Rack_id).flowRateUnit(n) = 0
                            Next
                        End If
                    End If
                Case 1 'Select m^3/s
                    ' Here the first block sets the stored unit to 1, so the block after it also
                    ' runs. It only multiplies by 1 and stores the same values again.
                    If rackObject(Rack_id).flowRateUnit(st) = 0 Then 'shows the Input is in otherUnit and changes to current unit (current m^3/s and change to otherUnit)
                        editRackAirFlowInput.Text = editRackAirFlowInput.Text * 0.00047194744393264364
                        If rackObject(Rack_id).inds Then
                            rackObject(Rack_id).flowRateUnit(st) = 1
                            rackObject(Rack_id).flowRate(st) = editRackAirFlowInput.Text
                        Else
                            Dim n As Integer
                            For n = 0 To rackObject(Rack_id).num - 1
                                rackObject(Rack_id).flowRate(n) = editRackAirFlowInput.Text
                                rackObject(Rack_id).flowRateUnit(n) = 1
                            Next
                        End If
                    End If
                    If rackObject(Rack_id).flowRateUnit(st) = 1 Then 'shows the Input is in same as change 
                        editRackAirFlowInput.Text = editRackAirFlowInput.Text * 1
                        If rackObject(Rack_id).inds Then
                            rackObject(Rack_id).flowRateUnit(st) = 1
                            rackObject(Rack_id).flowRate(st) = editRackAirFlowInput.Text
                        Else
                            Dim n As Integer
                            For n = 0 To rackObject(Rack_id).num - 1
                                rackObject(Rack_id).flowRate(n) = editRackAirFlowInput.Text
                                rackObject(Rack_id).flowRateUnit(n) = 1
                            Next
                        End If
                    End If
            End Select
        End If
        ' Runs even when nothing is selected, so loading the fields with the selection cleared
        ' still rounds the shown value to 3 decimals. Only the shown text is rounded, and the
        ' model keeps the unrounded value stored above. The next conversion still starts from this
        ' rounded text. Round is Math.Round, which sends a midpoint to the even digit. Empty or
        ' non-numeric text leaves the handler at its start, before any conversion.
        editRackAirFlowInput.Text = Round(CDbl(editRackAirFlowInput.Text), 3)

    End Sub

    ''' <summary>
    ''' Runs the model's final intersection check; checkModel_Click below calls the same routine.
    ''' </summary>
    Private Sub CheckModelBttn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckModelBttn.Click
        finalCheckforIntersection()
    End Sub
    ''' <summary>
    ''' Switches the selected object's fan on or off. The caption and the coil checkbox follow the
    ''' state, and editCrackStatus is set to index 0 for on or 1 for off before its handler is
    ''' called to apply the change.
    ''' </summary>
    Private Sub editCrackStat_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editCrackStat.CheckedChanged
        If DesignSurface1.SelectedObject IsNot Nothing Then
            ' The snapshot is taken before anything changes, so it holds the state from before the
            ' toggle.
            SaveTheScratch()
            If editCrackStat.Checked Then
                editCrackCoilStatus.Enabled = True
                editCrackStat.Text = "Fan:   ON"
            Else
                editCrackCoilStatus.Enabled = False
                editCrackStat.Text = "Fan:   OFF"
            End If
            ' Same mode rules as for racks: 0 and 0 apply at once; otherwise the user is asked
            ' about saving first.
            If ModeModule.dis_mode1 = 0 Then
                If ModeModule.dis_mode2 = 0 Then
                    If editCrackStat.Checked Then
                        ' The selection is cleared while editCrackStatus is set, then restored,
                        ' and the status handler is called once with the selection back in place.
                        Dim t2 As GraphicObjects.GraphicObject
                        t2 = DesignSurface1.SelectedObject
                        DesignSurface1.SelectedObject = Nothing

                        ' Switching the fan on also ticks the coil status. Switching it off leaves
                        ' that checkbox's value alone, though the step above has disabled it.
                        editCrackStatus.SelectedIndex = 0
                        editCrackCoilStatus.Checked = True
                        DesignSurface1.SelectedObject = t2
                        editCrackStatus_SelectedIndexChanged(sender, e)
                    Else
                        Dim t2 As GraphicObjects.GraphicObject
                        t2 = DesignSurface1.SelectedObject
                        DesignSurface1.SelectedObject = Nothing

                        editCrackStatus.SelectedIndex = 1
                        DesignSurface1.SelectedObject = t2
                        editCrackStatus_SelectedIndexChanged(sender, e)

                    End If
                    Exit Sub
                Else
                    Dim modemsg1 As New MsgBoxResult
                    modemsg1 = MsgBox("The model is modified, do you want to save the new model?", MsgBoxStyle.OkCancel, "CoolSim")
                    If modemsg1 = MsgBoxResult.Ok Then 'for ok


                        ' In this handler, the modes are set to 1 and 2 before the status is
                        ' changed and the model saved.
                        ModeModule.dis_mode2 = 2
                        ModeModule.dis_mode1 = 1
                        If editCrackStat.Checked Then
                            Dim t2 As GraphicObjects.GraphicObject
                            t2 = DesignSurface1.SelectedObject
                            DesignSurface1.SelectedObject = Nothing

                            editCrackStatus.SelectedIndex = 0
                            DesignSurface1.SelectedObject = t2
                            editCrackStatus_SelectedIndexChanged(sender, e)
                        Else
                            Dim t2 As GraphicObjects.GraphicObject
                            t2 = DesignSurface1.SelectedObject
                            DesignSurface1.SelectedObject = Nothing

                            editCrackStatus.SelectedIndex = 1
                            DesignSurface1.SelectedObject = t2
                            editCrackStatus_SelectedIndexChanged(sender, e)

                        End If

                        Dim strfname As String = fname
                        DesignSurface1.SelectedObject = Nothing
                        saveAsMenu_Click(sender, e)
                        editPanel.Visible = False
                        Dim strfname2 As String = fname
                        ' A new fname means the save wrote a new file, so the modes return to 0.
                        ' Otherwise dis_mode1 stays 1, and the block below applies the status
                        ' change a second time.
                        If strfname <> strfname2 Then
                            ModeModule.dis_mode2 = 0
                            ModeModule.dis_mode1 = 0
                            SimName = ""
                            SimLoc = ""
                        End If
                    Else 'for cancel
                        ' Cancel needs no Exit Sub: dis_mode1 is still 0 here, so the block below
                        ' is skipped.
                        DesignSurface1.SelectedObject = roomGraphicobject
                        editCrackTabControl.Visible = False
                        editRoomTabControl.Visible = True
                        editroomupdate()
                        ModeModule.dis_mode2 = 1
                    End If
                End If
            End If
            ' dis_mode1 = 1 applies the status change without asking.
            If ModeModule.dis_mode1 = 1 Then
                If editCrackStat.Checked Then
                    Dim t2 As GraphicObjects.GraphicObject
                    t2 = DesignSurface1.SelectedObject
                    DesignSurface1.SelectedObject = Nothing

                    editCrackStatus.SelectedIndex = 0
                    DesignSurface1.SelectedObject = t2
                    editCrackStatus_SelectedIndexChanged(sender, e)
                Else
                    Dim t2 As GraphicObjects.GraphicObject
                    t2 = DesignSurface1.SelectedObject
                    DesignSurface1.SelectedObject = Nothing

                    editCrackStatus.SelectedIndex = 1
                    DesignSurface1.SelectedObject = t2
                    editCrackStatus_SelectedIndexChanged(sender, e)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs the same intersection check as CheckModelBttn_Click.
    ''' </summary>
    Private Sub checkModel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles checkModel.Click
        finalCheckforIntersection()
    End Sub

    ''' <summary>
    ''' No Handles clause: this runs only when attached with AddHandler or called directly, and it
    ''' forwards to editCrackCCspec_SelectedIndexChanged.
    ''' </summary>
    Private Sub editCrackCCspec_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        editCrackCCspec_SelectedIndexChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Empty body without a Handles clause, so calling it has no effect.
    ''' </summary>
    Private Sub editCrackSupTempUnit_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Empty body without a Handles clause.
    ''' </summary>
    Private Sub editCrackHeatRejecUnit_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Empty body without a Handles clause.
    ''' </summary>
    Private Sub editCrackTempDropUnit_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Forwards the key event to editcracktempdropInput_Keydown; like the wrappers above, it has no
    ''' Handles clause.
    ''' </summary>
    Private Sub editCrackTempDropInput_KeyDown1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        editcracktempdropInput_Keydown(sender, e)
    End Sub

    ''' <summary>
    ''' Forwards the key event to editcracksuptempInput_Keydown.
    ''' </summary>
    Private Sub editCrackSupTempInput_KeyDown1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        editcracksuptempInput_Keydown(sender, e)
    End Sub

    ''' <summary>
    ''' Forwards the key event to editcrackheatrejecInput_Keydown.
    ''' </summary>
    Private Sub editCrackHeatRejecInput_KeyDown1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        editcrackheatrejecInput_Keydown(sender, e)
    End Sub
    ''' <summary>
    ''' Receives editindividualtile.CheckedChanged and passes it to
    ''' editindividualtile_CheckedChanged, which holds the logic.
    ''' </summary>
    Private Sub editindividualtile_CheckedChanged_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles editindividualtile.CheckedChanged
        editindividualtile_CheckedChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Receives editTileNumber.SelectedIndexChanged and passes it to
    ''' editTileNumber_SelectedIndexChanged.
    ''' </summary>
    Private Sub editTileNumber_SelectedIndexChanged_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles editTileNumber.SelectedIndexChanged
        editTileNumber_SelectedIndexChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Empty body and no Handles clause.
    ''' </summary>
    Private Sub Label118_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
End Class
