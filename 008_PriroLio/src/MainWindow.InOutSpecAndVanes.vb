' Event handlers on the main form that push edits of the selected object into the model and keep
' the edit panels in step. The in/out button copies the geometry, inlet/outlet counts, offsets,
' sizes and library of crackObject(Crac_id) into CracInletSpeciModule and CracLibModule fields. It
' then opens one dimension dialog, chosen by FlowType and Frontflowdir, and on OK applies the
' result through specinout. The vane checkbox handler rebuilds the editVaneCurveFlow choices from
' a length/width comparison and applies them through updating_obj. Both handlers share dis_mode1,
' dis_mode2, fname, SimName and SimLoc: when the model is marked modified a prompt offers save-as,
' and Cancel returns the UI to the room editor.
Imports System.Drawing.Drawing2D
Imports GraphicObjects
Imports PriroLio.GraphicObjects
Imports System.Math
Imports Microsoft.VisualBasic.FileIO
Imports Welvoro.RsfLib
Imports Welvoro.Comm
Imports Welvoro.Comm.Gui
Imports Welvoro.CoolSim
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Opens the dialog for the edited object's inlet/outlet layout and applies what the user
    ''' enters. Every shared module field is written before any ShowDialog call, so the values are
    ''' in place whichever dialog opens. The object edited is crackObject(Crac_id);
    ''' DesignSurface1.SelectedObject is only tested for Nothing.
    ''' </summary>
    Private Sub inOutSpecBttn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles inOutSpecBttn.Click
        ' With nothing selected the click does nothing.
        If DesignSurface1.SelectedObject Is Nothing Then
            Exit Sub
        Else
            ' The Using block creates and disposes all four dialogs, including on every Exit Sub
            ' path inside it, but at most one of them is shown per click.
            Using xzform As New CracRSDimXZForm, xyform As New CracRSDimXYForm, yzform As New CracRSDimYZForm, tfform As New TFCrackRSDimForm
            ' Position is copied unscaled, while length, width and height below go through
            ' conversions.
            CracInletSpeciModule.crx = crackObject(Crac_id).XPos
            CracInletSpeciModule.cry = crackObject(Crac_id).YPos
            'set in/out flow cross- section based on flow direction
            If crackObject(Crac_id).FlowType = 0 Then
                ' Graph length is scaled by 12 and divided by convertGraphLength: Len 120 with
                ' convertGraphLength 10 gives 120 * 12 / 10 = 144.
                CracInletSpeciModule.crlen = crackObject(Crac_id).Len * 12 / convertGraphLength
                CracInletSpeciModule.crwid = crackObject(Crac_id).Wid * 12 / convertGraphLength
            ElseIf crackObject(Crac_id).FlowType = 1 Then
                ' For FlowType 1 the height replaces one side. A "+X" or "-X" front flow puts the
                ' height in crlen and keeps the width; any other direction string keeps the length
                ' and puts the height in crwid.
                If crackObject(Crac_id).Frontflowdir = "+X" Or crackObject(Crac_id).Frontflowdir = "-X" Then
                    ' Height goes through returntofeetindex with its own unit index and is then
                    ' multiplied by 12, with no convertGraphLength division. If returntofeetindex
                    ' gives 8, crlen becomes 96.
                    CracInletSpeciModule.crlen = returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12
                    CracInletSpeciModule.crwid = crackObject(Crac_id).Wid * 12 / convertGraphLength
                Else
                    CracInletSpeciModule.crlen = crackObject(Crac_id).Len * 12 / convertGraphLength
                    CracInletSpeciModule.crwid = returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12
                End If

            ElseIf crackObject(Crac_id).FlowType = 2 Then
                ' FlowType 2 writes all three values: length and width as for FlowType 0, plus the
                ' height in crHgh. Only this path writes crHgh.
                CracInletSpeciModule.crlen = crackObject(Crac_id).Len * 12 / convertGraphLength
                CracInletSpeciModule.crwid = crackObject(Crac_id).Wid * 12 / convertGraphLength
                CracInletSpeciModule.crHgh = returntofeetindex(crackObject(Crac_id).Hgh, crackObject(Crac_id).hghUnit) * 12
            End If

            ' All five unit fields are fixed at 1 because every value above was already converted
            ' here; only the offsets below carry their own unit arrays.
            CracInletSpeciModule.crxu = 1
            CracInletSpeciModule.cryu = 1
            CracInletSpeciModule.crlenu = 1
            CracInletSpeciModule.crwidu = 1
            CracInletSpeciModule.crHghu = 1
            'set in/out number and flow direction
            CracInletSpeciModule.inlet_num = crackObject(Crac_id).inl.num
            CracInletSpeciModule.outlet_num = crackObject(Crac_id).out.num
            ' crack_flowtype is passed along with the section, so the meaning of crlen and crwid,
            ' which differs by FlowType above, travels with it.
            CracInletSpeciModule.crack_flowtype = crackObject(Crac_id).FlowType
            ' Direction strings map to codes: +X to 3, -X to -3, +Z to 1, -Z to -1. The
            ' comparisons are exact, so any other string leaves crack_flowdir at its previous
            ' value.
            If crackObject(Crac_id).Frontflowdir = "+X" Then
                CracInletSpeciModule.crack_flowdir = 3
            ElseIf crackObject(Crac_id).Frontflowdir = "-X" Then
                CracInletSpeciModule.crack_flowdir = -3
            End If

            ' This test is separate from the X test. Because one string can match at most one of
            ' the four values, the order of the two blocks does not change the result.
            If crackObject(Crac_id).Frontflowdir = "+Z" Then
                CracInletSpeciModule.crack_flowdir = 1
            ElseIf crackObject(Crac_id).Frontflowdir = "-Z" Then
                CracInletSpeciModule.crack_flowdir = -1
            End If
            'passing in/out number and x/z-offset to input/output module
            ReDim CracInletSpeciModule.inlet_offx(crackObject(Crac_id).inl.num), CracInletSpeciModule.inlet_offxu(crackObject(Crac_id).inl.num), CracInletSpeciModule.outlet_offx(crackObject(Crac_id).out.num), CracInletSpeciModule.outlet_offxu(crackObject(Crac_id).out.num), CracInletSpeciModule.inlet_offz(crackObject(Crac_id).inl.num), CracInletSpeciModule.inlet_offzu(crackObject(Crac_id).inl.num), CracInletSpeciModule.outlet_offz(crackObject(Crac_id).out.num), CracInletSpeciModule.outlet_offzu(crackObject(Crac_id).out.num)
            ' Each inlet offset is copied element by element together with its own unit entry into
            ' the freshly sized module arrays.
            For i = 0 To crackObject(Crac_id).inl.num - 1
                CracInletSpeciModule.inlet_offx(i) = crackObject(Crac_id).inl.offx(i)
                CracInletSpeciModule.inlet_offxu(i) = crackObject(Crac_id).inl.offxu(i)
                CracInletSpeciModule.inlet_offz(i) = crackObject(Crac_id).inl.offz(i)
                CracInletSpeciModule.inlet_offzu(i) = crackObject(Crac_id).inl.offzu(i)
            Next
            ' The outlet offsets are copied the same way, bounded by out.num.
            For i = 0 To crackObject(Crac_id).out.num - 1
                CracInletSpeciModule.outlet_offx(i) = crackObject(Crac_id).out.offx(i)
                CracInletSpeciModule.outlet_offxu(i) = crackObject(Crac_id).out.offxu(i)
                CracInletSpeciModule.outlet_offz(i) = crackObject(Crac_id).out.offz(i)
                CracInletSpeciModule.outlet_offzu(i) = crackObject(Crac_id).out.offzu(i)
            Next
            ' Inlet and outlet sizes are passed with their unit indexes unconverted, unlike the
            ' object's section above.
            CracInletSpeciModule.inlet_len = crackObject(Crac_id).inl.len
            CracInletSpeciModule.inlet_wid = crackObject(Crac_id).inl.wid
            CracInletSpeciModule.inlet_lunit = crackObject(Crac_id).inl.lunit
            CracInletSpeciModule.inlet_wunit = crackObject(Crac_id).inl.wunit
            CracInletSpeciModule.outlet_len = crackObject(Crac_id).out.len
            CracInletSpeciModule.outlet_wid = crackObject(Crac_id).out.wid
            CracInletSpeciModule.outlet_lunit = crackObject(Crac_id).out.lunit
            CracInletSpeciModule.outlet_wunit = crackObject(Crac_id).out.wunit
            ' The library name and type go through CracLibModule rather than CracInletSpeciModule.
            CracLibModule.cracLib = crackObject(Crac_id).cracLib
            CracLibModule.cracLibtype = crackObject(Crac_id).cracLibType

            ' FlowType 0 always uses the XZ dialog, whatever the front flow direction.
            If crackObject(Crac_id).FlowType = 0 Then 'cplate
                ' Any result other than OK ends the handler with nothing applied.
                If xzform.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    ' Flag rules used by every branch. With dis_mode1 0 and dis_mode2 0, the
                    ' result is applied at once and the handler returns. With dis_mode1 0 and
                    ' dis_mode2 nonzero, it is applied only through the prompt and only when
                    ' checkinoutdiff reports a change; otherwise nothing is applied, because the
                    ' dis_mode1 = 1 test further down is still false. With dis_mode1 1, the prompt
                    ' is skipped and the result is applied below.
                    If dis_mode1 = 0 Then 'create new model
                        If dis_mode2 = 0 Then 'new model
                            specinout()
                            Exit Sub
                        Else
                            ' When checkinoutdiff returns False the prompt is skipped and control
                            ' falls to the dis_mode1 test, which does nothing while dis_mode1 is
                            ' 0.
                            If checkinoutdiff() Then
                                Dim myResponse As Integer
                                ' Any result other than OK,
                                ' including closing the box, takes the cancel branch.
                                myResponse = MsgBox("The model is modified, do you want to save the new model?", vbOKCancel, "CoolSim")
                                If myResponse = MsgBoxResult.Ok Then  'click OK, Save the current model
                                    ' The result is applied before the flags change and save-as
                                    ' runs. With dis_mode1 now 1, the check after this block runs
                                    ' specinout a second time unless the save changed fname and
                                    ' reset the flags.
                                    specinout()
                                    dis_mode2 = 2
                                    dis_mode1 = 1
                                    ' fname is captured before the save so a changed name can be
                                    ' detected afterwards. If it changed, both flags return to 0
                                    ' and SimName and SimLoc are cleared; if not, dis_mode2 stays
                                    ' 2 and dis_mode1 stays 1.
                                    Dim tempfil As String
                                    tempfil = fname
                                    ' The selection, SimName and SimLoc are emptied before
                                    ' saveAsMenu_Click runs with this click's sender and
                                    ' arguments, and the selection is set to roomGraphicobject
                                    ' right after.
                                    DesignSurface1.SelectedObject = Nothing
                                    SimName = ""
                                    SimLoc = ""
                                    saveAsMenu_Click(sender, e)
                                    ' After saving, the room object is selected, every edit tab
                                    ' control except the room one is hidden, editroomupdate
                                    ' refreshes the room fields and editPanel is hidden.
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
                                    ' The comparison is a plain not-equal test on the two file
                                    ' name strings.
                                    If (tempfil = fname) = False Then
                                        dis_mode2 = 0
                                        dis_mode1 = 0
                                        SimName = ""
                                        SimLoc = ""
                                    End If
                                Else
                                    ' Cancel switches to the room editor the same way but leaves
                                    ' editPanel as it is and applies nothing.
                                    DesignSurface1.SelectedObject = roomGraphicobject
                                    editCrackTabControl.Visible = False
                                    editblockTabControl.Visible = False
                                    editbaffleTabControl.Visible = False
                                    editTileTabControl.Visible = False
                                    editRackTabControl.Visible = False
                                    editCableTabcontrol.Visible = False
                                    editRoomTabControl.Visible = True
                                    editroomupdate()
                                    dis_mode2 = 1 'existed modified model
                                    Exit Sub
                                End If
                            End If

                        End If

                    End If
                    ' Reached with dis_mode1 at 1, either from the start or after the OK save
                    ' above left fname unchanged.
                    If dis_mode1 = 1 Then 'create new model
                        specinout()
                    End If
                Else
                    Exit Sub
                End If

            ElseIf crackObject(Crac_id).FlowType = 1 Then 'enclosure
                ' For the enclosure type, a ±X front flow opens the YZ dialog and a ±Z front flow
                ' opens the XY dialog. Any other direction opens none, and the handler ends after
                ' the Using.
                If crackObject(Crac_id).Frontflowdir = "+X" Or crackObject(Crac_id).Frontflowdir = "-X" Then
                    ' The body follows the same flag and prompt flow as FlowType 0; only the
                    ' dialog differs.
                    If yzform.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        If dis_mode1 = 0 Then 'create new model
                            If dis_mode2 = 0 Then 'new model
                                specinout()
                                Exit Sub
                            Else
                                If checkinoutdiff() Then
                                    Dim myResponse As Integer
                                    myResponse = MsgBox("The model is modified, do you want to save the new model?", vbOKCancel, "CoolSim")
                                    If myResponse = MsgBoxResult.Ok Then  'click OK, Save the current model
                                        specinout()
                                        dis_mode2 = 2
                                        dis_mode1 = 1
                                        Dim tempfil As String
                                        tempfil = fname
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
                                        If (tempfil = fname) = False Then
                                            dis_mode2 = 0
                                            dis_mode1 = 0
                                            SimName = ""
                                            SimLoc = ""
                                        End If
                                    Else
                                        DesignSurface1.SelectedObject = roomGraphicobject
                                        editCrackTabControl.Visible = False
                                        editblockTabControl.Visible = False
                                        editbaffleTabControl.Visible = False
                                        editTileTabControl.Visible = False
                                        editRackTabControl.Visible = False
                                        editCableTabcontrol.Visible = False
                                        editRoomTabControl.Visible = True
                                        editroomupdate()
                                        dis_mode2 = 1 'existed modified model
                                        Exit Sub
                                    End If
                                End If
                            End If
                        End If
                        If dis_mode1 = 1 Then 'create new model
                            specinout()
                        End If
                    Else
                        Exit Sub
                    End If
                ElseIf crackObject(Crac_id).Frontflowdir = "+Z" Or crackObject(Crac_id).Frontflowdir = "-Z" Then
                    ' The XY dialog branch follows the same flow; a non-OK result returns with
                    ' nothing applied.
                    If xyform.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        If dis_mode1 = 0 Then 'create new model
                            If dis_mode2 = 0 Then 'new model
                                specinout()
                                Exit Sub
                            Else
                                If checkinoutdiff() Then
                                    Dim myResponse As Integer
                                    myResponse = MsgBox("The model is modified, do you want to save the new model?", vbOKCancel, "CoolSim")
                                    If myResponse = MsgBoxResult.Ok Then  'click OK, Save the current model
                                        specinout()
                                        dis_mode2 = 2
                                        dis_mode1 = 1
                                        Dim tempfil As String
                                        tempfil = fname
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
                                        If (tempfil = fname) = False Then
                                            dis_mode2 = 0
                                            dis_mode1 = 0
                                            SimName = ""
                                            SimLoc = ""
                                        End If
                                    Else
                                        DesignSurface1.SelectedObject = roomGraphicobject
                                        editCrackTabControl.Visible = False
                                        editblockTabControl.Visible = False
                                        editbaffleTabControl.Visible = False
                                        editTileTabControl.Visible = False
                                        editRackTabControl.Visible = False
                                        editCableTabcontrol.Visible = False
                                        editRoomTabControl.Visible = True
                                        editroomupdate()
                                        dis_mode2 = 1 'existed modified model
                                        Exit Sub
                                    End If
                                End If
                            End If
                        End If
                        If dis_mode1 = 1 Then 'create new model
                            specinout()
                        End If
                    Else
                        Exit Sub
                    End If
                End If

            End If

            ' This is a separate If rather than ElseIf, but only FlowType 2 reaches it, so at most
            ' one FlowType block shows a dialog per click.
            If crackObject(Crac_id).FlowType = 2 Then 'timed flow
                If crackObject(Crac_id).Frontflowdir = "+X" Or crackObject(Crac_id).Frontflowdir = "-X" Then
                    ' TFFlowDir gets the raw direction string before tfform is shown. The same
                    ' tfform serves both ±X and ±Z.
                    CracInletFlowModule.TFFlowDir = crackObject(Crac_id).Frontflowdir
                    ' There is no Else here: a non-OK result falls through to End Using with
                    ' nothing applied.
                    If tfform.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        If dis_mode1 = 0 Then 'create new model
                            If dis_mode2 = 0 Then 'new model
                                specinout()
                                Exit Sub
                            Else
                                If checkinoutdiff() Then
                                    Dim myResponse As Integer

                                    myResponse = MsgBox("The model is modified, do you want to save the new model?", vbOKCancel, "CoolSim")
                                    If myResponse = MsgBoxResult.Ok Then  'click OK, Save the current model
                                        specinout()
                                        dis_mode2 = 2
                                        dis_mode1 = 1
                                        Dim tempfil As String
                                        tempfil = fname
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
                                        If (tempfil = fname) = False Then
                                            dis_mode2 = 0
                                            dis_mode1 = 0
                                            SimName = ""
                                            SimLoc = ""
                                        End If
                                    Else
                                        DesignSurface1.SelectedObject = roomGraphicobject
                                        editCrackTabControl.Visible = False
                                        editblockTabControl.Visible = False
                                        editbaffleTabControl.Visible = False
                                        editTileTabControl.Visible = False
                                        editRackTabControl.Visible = False
                                        editCableTabcontrol.Visible = False
                                        editRoomTabControl.Visible = True
                                        editroomupdate()
                                        dis_mode2 = 1 'existed modified model
                                        Exit Sub
                                    End If
                                End If
                            End If
                        End If
                        If dis_mode1 = 1 Then 'create new model
                            specinout()
                        End If
                    End If

                ElseIf crackObject(Crac_id).Frontflowdir = "+Z" Or crackObject(Crac_id).Frontflowdir = "-Z" Then
                    ' The ±Z branch takes the same steps as the ±X branch, with TFFlowDir set from
                    ' this direction.
                    CracInletFlowModule.TFFlowDir = crackObject(Crac_id).Frontflowdir
                    If tfform.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        If dis_mode1 = 0 Then 'create new model
                            If dis_mode2 = 0 Then 'new model
                                specinout()
                                Exit Sub
                            Else
                                If checkinoutdiff() Then
                                    Dim myResponse As Integer
                                    myResponse = MsgBox("The model is modified, do you want to save the new model?", vbOKCancel, "CoolSim")
                                    If myResponse = MsgBoxResult.Ok Then  'click OK, Save the current model
                                        specinout()
                                        dis_mode2 = 2
                                        dis_mode1 = 1
                                        Dim tempfil As String
                                        tempfil = fname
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
                                        If (tempfil = fname) = False Then
                                            dis_mode2 = 0
                                            dis_mode1 = 0
                                            SimName = ""
                                            SimLoc = ""
                                        End If
                                    Else
                                        DesignSurface1.SelectedObject = roomGraphicobject
                                        editCrackTabControl.Visible = False
                                        editblockTabControl.Visible = False
                                        editbaffleTabControl.Visible = False
                                        editTileTabControl.Visible = False
                                        editRackTabControl.Visible = False
                                        editCableTabcontrol.Visible = False
                                        editRoomTabControl.Visible = True
                                        editroomupdate()
                                        dis_mode2 = 1 'existed modified model
                                        Exit Sub
                                    End If
                                End If
                            End If
                        End If
                        If dis_mode1 = 1 Then 'create new model
                            specinout()
                        End If
                    End If
                Else
                    ' A timed-flow object whose direction is neither ±X nor ±Z gets no dialog.
                    Exit Sub
                End If

            End If
            End Using
        End If

    End Sub
    ''' <summary>
    ''' When something is selected, the on option sets editCrackStatus to its first entry; the off
    ''' handler below sets the second.
    ''' </summary>
    Private Sub editcrackOn_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If DesignSurface1.SelectedObject Is Nothing Then
        Else
            editCrackStatus.SelectedIndex = 0
        End If
    End Sub
    Private Sub editCrackOff_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If DesignSurface1.SelectedObject Is Nothing Then
        Else
            editCrackStatus.SelectedIndex = 1
        End If
    End Sub
    ''' <summary>
    ''' Toggles vane editing for the object being edited. When checked, it shows the curve-flow
    ''' picker, enables the vane height inputs seeded from the room's editroompt value and unit, and
    ''' fills the picker from the length/width comparison. When unchecked, it hides and disables
    ''' them. Either way the change is written back through updating_obj, behind the same
    ''' dis_mode1/dis_mode2 prompt flow as the in/out button but without a checkinoutdiff test.
    ''' </summary>
    Private Sub editVaneCheck_CheckedChanged_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles editVaneCheck.CheckedChanged
        If DesignSurface1.SelectedObject Is Nothing Then
        Else
            If editVaneCheck.Checked = True Then

                ' The picker and its label are made visible before the item list below is rebuilt.
                editvanecurveflowlabel.Visible = True
                editVaneCurveFlow.Visible = True

                txtVaneHgh.Enabled = True
                cmbVaneHghUnit.Enabled = True

                ' The vane height defaults to the room's editroompt text and unit each time the
                ' box is checked, which overwrites any earlier vane height in those controls.
                cmbVaneHghUnit.SelectedIndex = editroomptUnit.SelectedIndex
                txtVaneHgh.Text = editroompt.Text
                cmbVaneHghUnit.SelectedIndex = editroomptUnit.SelectedIndex
                ' Length and width are both converted to feet before comparing, so sides entered
                ' in different units compare correctly. When the length is greater, only ±z is
                ' offered: length 10 ft against width 4 ft lists "+z" and "-z". The three tests
                ' are separate Ifs rather than ElseIf.
                If returntofeetindex(editCrackLenInput.Text, editCracklenUnit.SelectedIndex) > returntofeetindex(editCrackWidInput.Text, editCrackWidUnit.SelectedIndex) Then
                    editVaneCurveFlow.Items.Clear()
                    editVaneCurveFlow.Items.Add("+z")
                    editVaneCurveFlow.Items.Add("-z")

                    If DesignSurface1.SelectedObject Is Nothing Then
                    Else
                        If dis_mode1 = 0 Then 'create new model
                            If dis_mode2 = 0 Then 'new model
                                ' A loc of 1 picks the first item and any other value the second.
                                ' With ±z listed, loc 1 selects "+z" and loc 2 selects "-z".
                                If crackObject(Crac_id).loc = 1 Then
                                    editVaneCurveFlow.SelectedIndex = 0
                                Else
                                    editVaneCurveFlow.SelectedIndex = 1
                                End If


                                ' updating_obj writes the vane settings back. The new-model path
                                ' returns here, which skips the final enable sync; the height
                                ' inputs were already enabled above.
                                updating_obj()
                                Exit Sub

                            Else
                                ' There is no checkinoutdiff test here, so whenever dis_mode2 is
                                ' nonzero the prompt appears on every toggle.
                                Dim myResponse As Integer
                                myResponse = MsgBox("The model is modified, do you want to save the new model?", vbOKCancel, "CoolSim")
                                If myResponse = MsgBoxResult.Ok Then  'click OK, Save the current model
                                    If crackObject(Crac_id).loc = 1 Then
                                        editVaneCurveFlow.SelectedIndex = 0
                                    Else
                                        editVaneCurveFlow.SelectedIndex = 1
                                    End If


                                    ' updating_obj runs before the flags change and before
                                    ' saveAsMenu_Click is called.
                                    updating_obj()

                                    ' As in the in/out handler, the flags are set after applying.
                                    ' Here only the selection is cleared before save-as; SimName
                                    ' and SimLoc are cleared only afterwards, and only if fname
                                    ' changed.
                                    dis_mode2 = 2
                                    dis_mode1 = 1
                                    Dim tempfil As String
                                    tempfil = fname
                                    DesignSurface1.SelectedObject = Nothing
                                    saveAsMenu_Click(sender, e)
                                    DesignSurface1.SelectedObject = roomGraphicobject
                                    editPanel.Visible = False
                                    If (tempfil = fname) = False Then
                                        dis_mode2 = 0
                                        dis_mode1 = 0
                                        SimName = ""
                                        SimLoc = ""
                                    End If
                                Else
                                    ' Cancel hides only the crack tab and shows the room tab. The
                                    ' other edit tabs and editPanel are left as they are, and the
                                    ' vane change is not applied.
                                    DesignSurface1.SelectedObject = roomGraphicobject
                                    editCrackTabControl.Visible = False
                                    editRoomTabControl.Visible = True
                                    editroomupdate()
                                    dis_mode2 = 1 'existed modified model
                                    Exit Sub
                                End If
                            End If

                        End If

                        ' Runs when dis_mode1 was already 1, or after an OK save that left fname
                        ' unchanged; in the latter case the selection and updating_obj run a
                        ' second time.
                        If dis_mode1 = 1 Then 'create new model

                            If crackObject(Crac_id).loc = 1 Then
                                editVaneCurveFlow.SelectedIndex = 0
                            Else
                                editVaneCurveFlow.SelectedIndex = 1
                            End If


                            updating_obj()
                        End If
                    End If
                End If
                ' When the width is greater, only ±x is offered: length 3 ft against width 8 ft
                ' lists "+x" and "-x", and loc 1 selects "+x".
                If returntofeetindex(editCrackLenInput.Text, editCracklenUnit.SelectedIndex) < returntofeetindex(editCrackWidInput.Text, editCrackWidUnit.SelectedIndex) Then
                    editVaneCurveFlow.Items.Clear()
                    editVaneCurveFlow.Items.Add("+x")
                    editVaneCurveFlow.Items.Add("-x")

                    If DesignSurface1.SelectedObject Is Nothing Then
                    Else
                        If dis_mode1 = 0 Then 'create new model
                            If dis_mode2 = 0 Then 'new model
                                If crackObject(Crac_id).loc = 1 Then
                                    editVaneCurveFlow.SelectedIndex = 0
                                Else
                                    editVaneCurveFlow.SelectedIndex = 1
                                End If

                                updating_obj()
                                Exit Sub

                            Else
                                Dim myResponse As Integer
                                myResponse = MsgBox("The model is modified, do you want to save the new model?", vbOKCancel, "CoolSim")
                                If myResponse = MsgBoxResult.Ok Then  'click OK, Save the current model
                                    If crackObject(Crac_id).loc = 1 Then
                                        editVaneCurveFlow.SelectedIndex = 0
                                    Else
                                        editVaneCurveFlow.SelectedIndex = 1
                                    End If


                                    updating_obj()

                                    dis_mode2 = 2
                                    dis_mode1 = 1
                                    Dim tempfil As String
                                    tempfil = fname
                                    DesignSurface1.SelectedObject = Nothing
                                    saveAsMenu_Click(sender, e)
                                    DesignSurface1.SelectedObject = roomGraphicobject
                                    editPanel.Visible = False
                                    If (tempfil = fname) = False Then
                                        dis_mode2 = 0
                                        dis_mode1 = 0
                                        SimName = ""
                                        SimLoc = ""
                                    End If
                                Else
                                    DesignSurface1.SelectedObject = roomGraphicobject
                                    editCrackTabControl.Visible = False
                                    editRoomTabControl.Visible = True
                                    editroomupdate()
                                    dis_mode2 = 1 'existed modified model
                                    Exit Sub
                                End If
                            End If

                        End If

                        If dis_mode1 = 1 Then 'create new model

                            If crackObject(Crac_id).loc = 1 Then
                                editVaneCurveFlow.SelectedIndex = 0
                            Else
                                editVaneCurveFlow.SelectedIndex = 1
                            End If


                            updating_obj()
                        End If
                    End If
                End If
                ' Equal sides list all four directions, but the loc test still chooses only index
                ' 0 or 1, so the default is "+x" or "-x". A z direction has to be picked in the
                ' list.
                If returntofeetindex(editCrackLenInput.Text, editCracklenUnit.SelectedIndex) = returntofeetindex(editCrackWidInput.Text, editCrackWidUnit.SelectedIndex) Then
                    editVaneCurveFlow.Items.Clear()
                    editVaneCurveFlow.Items.Add("+x")
                    editVaneCurveFlow.Items.Add("-x")
                    editVaneCurveFlow.Items.Add("+z")
                    editVaneCurveFlow.Items.Add("-z")


                    If DesignSurface1.SelectedObject Is Nothing Then
                    Else
                        If dis_mode1 = 0 Then 'create new model
                            If dis_mode2 = 0 Then 'new model
                                If crackObject(Crac_id).loc = 1 Then
                                    editVaneCurveFlow.SelectedIndex = 0
                                Else
                                    editVaneCurveFlow.SelectedIndex = 1
                                End If
                                updating_obj()
                                Exit Sub
                            Else
                                Dim myResponse As Integer
                                myResponse = MsgBox("The model is modified, do you want to save the new model?", vbOKCancel, "CoolSim")
                                If myResponse = MsgBoxResult.Ok Then  'click OK, Save the current model
                                    If crackObject(Crac_id).loc = 1 Then
                                        editVaneCurveFlow.SelectedIndex = 0
                                    Else
                                        editVaneCurveFlow.SelectedIndex = 1
                                    End If
                                    updating_obj()
                                    dis_mode2 = 2
                                    dis_mode1 = 1
                                    Dim tempfil As String
                                    tempfil = fname
                                    DesignSurface1.SelectedObject = Nothing
                                    saveAsMenu_Click(sender, e)
                                    DesignSurface1.SelectedObject = roomGraphicobject
                                    editPanel.Visible = False
                                    If (tempfil = fname) = False Then
                                        dis_mode2 = 0
                                        dis_mode1 = 0
                                        SimName = ""
                                        SimLoc = ""
                                    End If

                                Else
                                    DesignSurface1.SelectedObject = roomGraphicobject
                                    editCrackTabControl.Visible = False
                                    editRoomTabControl.Visible = True
                                    editroomupdate()
                                    dis_mode2 = 1 'existed modified model
                                    Exit Sub
                                End If
                            End If

                        End If

                        If dis_mode1 = 1 Then 'create new model
                            If crackObject(Crac_id).loc = 1 Then
                                editVaneCurveFlow.SelectedIndex = 0
                            Else
                                editVaneCurveFlow.SelectedIndex = 1
                            End If
                            updating_obj()
                        End If
                    End If
                End If
            Else
                ' When unchecked, the picker is hidden and the height inputs disabled. The object
                ' is then updated through the same flag and prompt flow, without touching the
                ' picker's items.
                editvanecurveflowlabel.Visible = False
                editVaneCurveFlow.Visible = False

                txtVaneHgh.Enabled = False
                cmbVaneHghUnit.Enabled = False

                If DesignSurface1.SelectedObject Is Nothing Then
                Else
                    If dis_mode1 = 0 Then 'create new model
                        If dis_mode2 = 0 Then 'new model
                            ' For a new model with the box cleared, the change is applied and the
                            ' handler returns.
                            updating_obj()
                            Exit Sub
                        Else
                            Dim myResponse As Integer
                            myResponse = MsgBox("The model is modified, do you want to save the new model?", vbOKCancel, "CoolSim")
                            If myResponse = MsgBoxResult.Ok Then  'click OK, Save the current model
                                ' OK applies the cleared vane, sets the flags and runs save-as.
                                ' The flags are reset only if fname changed, and otherwise
                                ' updating_obj runs again in the dis_mode1 test below.
                                updating_obj()
                                dis_mode2 = 2
                                dis_mode1 = 1
                                Dim tempfil As String
                                tempfil = fname
                                DesignSurface1.SelectedObject = Nothing
                                saveAsMenu_Click(sender, e)
                                DesignSurface1.SelectedObject = roomGraphicobject
                                editPanel.Visible = False
                                If (tempfil = fname) = False Then
                                    dis_mode2 = 0
                                    dis_mode1 = 0
                                    SimName = ""
                                    SimLoc = ""
                                End If
                            Else
                                ' Cancel leaves the vane change unapplied and marks the model as
                                ' modified.
                                DesignSurface1.SelectedObject = roomGraphicobject
                                editCrackTabControl.Visible = False
                                editRoomTabControl.Visible = True
                                editroomupdate()
                                dis_mode2 = 1 'existed modified model
                                Exit Sub
                            End If
                        End If

                    End If

                    If dis_mode1 = 1 Then 'create new model
                        updating_obj()
                    End If
                End If

            End If
            ' Resyncs the height inputs with the checkbox. This is reached only on paths that did
            ' not exit early, such as the dis_mode1 = 1 path or an OK save.
            If editVaneCheck.Checked = True Then
                txtVaneHgh.Enabled = True
                cmbVaneHghUnit.Enabled = True
            Else
                txtVaneHgh.Enabled = False
                cmbVaneHghUnit.Enabled = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Forwards to editVaneCurveFlow_SelectedIndexChanged so both handler names run the same logic.
    ''' </summary>
    Private Sub editVaneCurveFlow_SelectedIndexChanged_1(ByVal sender As Object, ByVal e As System.EventArgs)
        editVaneCurveFlow_SelectedIndexChanged(sender, e)
    End Sub
    ''' <summary>
    ''' When the tile's inds flag is set, a selected tile number that is no longer below the count
    ''' in editTileNum resets to 0 before updateBttn_Click applies the change.
    ''' </summary>
    Private Sub edittileNum_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If DesignSurface1.SelectedObject Is Nothing Then
        Else
            If tileobject(Tile_id).inds = True Then
                Dim u As Integer
                u = editTileNumber.SelectedIndex
                ' editTileNum.Text is converted implicitly for the comparison with the Integer
                ' index. With a text of "3", index 3 resets to 0 and index 2 stays.
                If u >= editTileNum.Text Then editTileNumber.SelectedIndex = 0
            End If
            updateBttn_Click(sender, e)
        End If
    End Sub

End Class
