' Handles edit-panel events for the object selected on DesignSurface1: changing the library type
' of the cooling unit at crackObject(Crac_id), and Enter-key, combo and checkbox inputs for the
' XDO, XDV and supcool entries. Most handlers follow the same shape: they act only while something
' is selected, check the typed value, and then hand off to updateBttn_Click to apply the panel.
' When a value is rejected, they show a message and call editSupCoolUpdate instead. The type
' handler can first offer a save-as, steered by the dis_mode1/dis_mode2 flags. It then copies
' inlet and outlet specs from CracInletSpeciModule into the unit, re-aligns it, and calls
' changeMyCRAC before editCrackUpdate. Shared state read here includes Crac_id, SupCool_id,
' rackObject, convertGraphLength, Origin_x/Origin_y and sdx/sdz.
Imports Welvoro.Comm.Graphics
Imports Welvoro.Comm.Collections
Imports System.IO
Imports Welvoro.RSFLib

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs in three phases. First, a possible save-as prompt. Second, applying the chosen type to
    ''' the selected unit, either through the database dialog for "New" or through a library lookup.
    ''' Third, enabling or disabling the CRAC inputs. The third phase runs even when nothing is
    ''' selected, and is skipped only by the Exit Sub in the discard path.
    ''' </summary>
    Private Sub cracType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cracType.SelectedIndexChanged

        ' The prompt is offered only when an object is selected, dis_mode1 is 0 and dis_mode2 is
        ' nonzero.
        If DesignSurface1.SelectedObject IsNot Nothing Then

            'This code is to handle the cases where user does not change the mode and in edit mode editing the crac type.


            If dis_mode1 = 0 Then
                If dis_mode2 <> 0 Then

                    'asking for saving the file

                    Dim val As Integer
                    ' With OkCancel the box returns either MsgBoxResult.Ok or MsgBoxResult.Cancel.
                    val = MsgBox("The model will be modified, do you want to save it as a new model?",  _
                                 MsgBoxStyle.OkCancel, "CoolSim")




                    ' Any result other than OK takes the path that discards the
                    ' change.
                    If val = MsgBoxResult.Ok Then   '''OK
                        ' The flags hold 2 and 1 while saveAsMenu_Click runs, and they keep those
                        ' values afterwards unless the file name changes.
                        dis_mode2 = &H2     ''in edit mode
                        dis_mode1 = &H1     ''in saving the file

                        Dim st1, st2 As String

                        ' fname is read before and after the save-as call; the two values are
                        ' compared below to tell whether a different file name was set.
                        st1 = fname

                        Dim save As GraphicObjects.GraphicObject


                        ' The selection is parked in a local and cleared while saveAsMenu_Click
                        ' runs, then put back, so save-as runs with no object selected.
                        save = DesignSurface1.SelectedObject
                        DesignSurface1.SelectedObject = Nothing

                        SimName = ""
                        SimLoc = ""

                        saveAsMenu_Click(sender, e)

                        DesignSurface1.SelectedObject = save

                        st2 = fname


                        ' When fname is unchanged, the flags stay at 2 and 1. When it differs,
                        ' both flags return to 0 and SimName and SimLoc are blanked a second time.
                        If st1 = st2 Then
                            ' do not go in test mode here by setting SIMNAME and SIMLOC to ""

                        Else
                            dis_mode2 = &H0     ''in Test mode
                            dis_mode1 = &H0     ''in saving the file

                            SimName = ""
                            SimLoc = ""

                        End If
                    Else
                        ''NO
                        ''IF NOT TAKE THE CHANGES BACK
                        DesignSurface1.SelectedObject = roomGraphicobject   '''just to avoid the recursive call.

                        ' Only the room tab stays visible. The room panel is refreshed by
                        ' editroomupdate, and dis_mode2 is set to 1.
                        editCrackTabControl.Visible = False
                        editblockTabControl.Visible = False
                        editbaffleTabControl.Visible = False
                        editTileTabControl.Visible = False
                        editRackTabControl.Visible = False
                        editCableTabcontrol.Visible = False
                        editRoomTabControl.Visible = True

                        editroomupdate()
                        dis_mode2 = &H1     ''in edit mode

                        ' A leftover dummyblock is removed from the surface and the field is
                        ' cleared, so a later pass does not try to delete it again.
                        If Not dummyblock Is Nothing Then
                            DesignSurface1.DeleteObject(dummyblock)
                            dummyblock = Nothing
                        End If

                        ' Leaving here skips both the type change and the final enable/disable
                        ' step, so the unit itself is not altered.
                        Exit Sub

                    End If
                End If
            End If

        End If


        ' Tested again because the save-as path above clears the selection and then restores it.
        If DesignSurface1.SelectedObject IsNot Nothing Then
            ' SaveTheScratch runs before any field of the unit is changed.
            SaveTheScratch()

            Dim [ctype] As String
            Dim ctind As Integer

            ' The brackets are needed because CType is a Visual Basic keyword.
            [ctype] = cracType.SelectedItem
            ctind = cracType.SelectedIndex

            If [ctype] = "New" Then
                Dim obj As CoolSimDatabaseForm
                obj = New CoolSimDatabaseForm


                ' The unit is marked user-defined, with library "New" and type "User Defined",
                ' before the dialog opens. These values stay even if the dialog is cancelled.
                crackObject(Crac_id).udef = True

                crackObject(Crac_id).cracLibType = "User Defined"
                crackObject(Crac_id).cracLib = "New"


                ' The dialog receives this form and the unit's current flow type before it is
                ' shown.
                obj.frm = Me

                obj.Flowtype = crackObject(Crac_id).FlowType

                If obj.ShowDialog = System.Windows.Forms.DialogResult.OK Then

                    Dim saveloc As Integer

                    saveloc = crackObject(Crac_id).loc

                    ' loc is forced to 1 before the graphics are rebuilt, in both the "New" path
                    ' and the library path.
                    crackObject(Crac_id).loc = 1

                    ''''////When a CRAC object is new we don't delete and rebuild it's object, the change in its dimension
                    'or orientation is handled in the changeMyCrac function.
                    Dim tempx, tempz As Double

                    ' Width and Height are read before updateCRACFromLib so that the alignment
                    ' below follows the old shape. For example, width 6 and height 3 give tempx >
                    ' tempz, which leads to alignXBttn_Click.
                    tempx = crackObject(Crac_id).crackGraphicObject.Width
                    tempz = crackObject(Crac_id).crackGraphicObject.Height

                    ' Uses the library name and type currently held in CracLibModule rather than
                    ' the combo selections.
                    updateCRACFromLib(CracLibModule.cracLib, CracLibModule.cracLibtype)

                    ' Any of the four helper graphics that exist are deleted from the surface
                    ' before recentCrackUpdate is called at the selected object's X and Y.
                    ' Graphics that are Nothing are skipped.
                    If Not crackObject(Crac_id).statObject Is Nothing Then
                        DesignSurface1.DeleteObject(crackObject(Crac_id).statObject)
                    End If

                    If Not crackObject(Crac_id).dirObject Is Nothing Then
                        DesignSurface1.DeleteObject(crackObject(Crac_id).dirObject)
                    End If


                    If Not crackObject(Crac_id).recObject Is Nothing Then
                        DesignSurface1.DeleteObject(crackObject(Crac_id).recObject)
                    End If

                    If Not crackObject(Crac_id).makeText Is Nothing Then
                        DesignSurface1.DeleteObject(crackObject(Crac_id).makeText)
                    End If

                    recentCrackUpdate(DesignSurface1.SelectedObject.X, DesignSurface1.SelectedObject.Y)

                    '''here the number of input and output should also be updated.
                    crackObject(Crac_id).inl.num = CracInletSpeciModule.inlet_num
                    ' Inlet count, size and units are copied from CracInletSpeciModule. The count
                    ' must be set first, because the ReDims that follow size their arrays from it.
                    crackObject(Crac_id).inl.len = CracInletSpeciModule.inlet_len
                    crackObject(Crac_id).inl.wid = CracInletSpeciModule.inlet_wid
                    crackObject(Crac_id).inl.lunit = CracInletSpeciModule.inlet_lunit
                    crackObject(Crac_id).inl.wunit = CracInletSpeciModule.inlet_wunit
                    ' ReDim without Preserve drops the old offsets. An upper bound of num gives
                    ' num+1 slots; for example, num 2 allocates indices 0 to 2, and the loop fills
                    ' only 0 and 1.
                    ReDim crackObject(Crac_id).inl.offx(crackObject(Crac_id).inl.num)
                    ReDim crackObject(Crac_id).inl.offxu(crackObject(Crac_id).inl.num)
                    ReDim crackObject(Crac_id).inl.offz(crackObject(Crac_id).inl.num)
                    ReDim crackObject(Crac_id).inl.offzu(crackObject(Crac_id).inl.num)

                    Dim in_ctr As Integer


                    ' When num is 0 the loop body does not run, and the offset arrays keep the
                    ' single default slot.
                    For in_ctr = 0 To crackObject(Crac_id).inl.num - 1
                        crackObject(Crac_id).inl.offx(in_ctr) = CracInletSpeciModule.inlet_offx(in_ctr)
                        crackObject(Crac_id).inl.offz(in_ctr) = CracInletSpeciModule.inlet_offz(in_ctr)
                        crackObject(Crac_id).inl.offxu(in_ctr) = CracInletSpeciModule.inlet_offxu(in_ctr)
                        crackObject(Crac_id).inl.offzu(in_ctr) = CracInletSpeciModule.inlet_offzu(in_ctr)
                    Next

                    '''here the number of input and output should also be updated.
                    crackObject(Crac_id).out.num = CracInletSpeciModule.outlet_num
                    ' Outlets are copied the same way as inlets: count first, then ReDim, then a
                    ' loop from 0 to num-1.
                    crackObject(Crac_id).out.len = CracInletSpeciModule.outlet_len
                    crackObject(Crac_id).out.wid = CracInletSpeciModule.outlet_wid
                    crackObject(Crac_id).out.lunit = CracInletSpeciModule.outlet_lunit
                    crackObject(Crac_id).out.wunit = CracInletSpeciModule.outlet_wunit
                    ReDim crackObject(Crac_id).out.offx(crackObject(Crac_id).out.num)
                    ReDim crackObject(Crac_id).out.offxu(crackObject(Crac_id).out.num)
                    ReDim crackObject(Crac_id).out.offz(crackObject(Crac_id).out.num)
                    ReDim crackObject(Crac_id).out.offzu(crackObject(Crac_id).out.num)

                    For in_ctr = 0 To crackObject(Crac_id).out.num - 1
                        crackObject(Crac_id).out.offx(in_ctr) = CracInletSpeciModule.outlet_offx(in_ctr)
                        crackObject(Crac_id).out.offz(in_ctr) = CracInletSpeciModule.outlet_offz(in_ctr)
                        crackObject(Crac_id).out.offxu(in_ctr) = CracInletSpeciModule.outlet_offxu(in_ctr)
                        crackObject(Crac_id).out.offzu(in_ctr) = CracInletSpeciModule.outlet_offzu(in_ctr)
                    Next

                    ' change the module to original value
                    CracLibModule.cracLib = "New"
                    ' CracLibModule is set back to "New" and "User Defined" after the copy, so it
                    ' no longer holds the values the lookup used.
                    CracLibModule.cracLibtype = "User Defined"

                    ' Ties and taller shapes go to alignZBttn_Click. For example, 4 by 4 picks Z.
                    If tempx > tempz Then   '  allign is along x
                        alignXBttn_Click(sender, e)
                    Else
                        alignZBttn_Click(sender, e)
                    End If

                    ''aligning complete.

                    changeMyCRAC()
                    ' The panel is refreshed only after changeMyCRAC, so it shows the unit as
                    ' changed.
                    editCrackUpdate()

                Else
                    ' When the dialog is not confirmed, the current panel values are applied
                    ' through updateBttn_Click. The user-defined markings set above remain in
                    ' place.
                    updateBttn_Click(sender, e)
                End If

            Else

                '''IN FRONT FLOW  MANUFACTURE WOULD COME FROM CMBCRACKMANFFORFF
                If CracFLowType.SelectedItem.ToString.ToLower = "frontflow" Then
                    ' Which combo supplies the library type depends on the settings. Front flow
                    ' uses cmbCrackManfForFF, down flow on a raised floor uses cracManf, and top
                    ' flow on a non-raised floor uses cmbCracManfForTF. If none of these match,
                    ' udef and the library fields keep their old values.
                    crackObject(Crac_id).udef = False
                    crackObject(Crac_id).cracLibType = cmbCrackManfForFF.SelectedItem
                    crackObject(Crac_id).cracLib = cracType.SelectedItem


                ElseIf (CracFLowType.SelectedItem.ToString.ToLower = "downflow") And raisedFloor.Checked = True Then
                    crackObject(Crac_id).udef = False
                    crackObject(Crac_id).cracLibType = cracManf.SelectedItem
                    crackObject(Crac_id).cracLib = cracType.SelectedItem

                End If

                ' When a front-flow match and a non-raised top-flow match both hold, the top-flow
                ' block runs last and its values are the ones kept.
                If nonRaisedFloor.Checked Then


                    ' Needs an item selected in cmbNonRaiseCracFlowType, because ToString is
                    ' called on its SelectedItem.
                    If cmbNonRaiseCracFlowType.SelectedItem.ToString.ToLower = "topflow" Then
                        crackObject(Crac_id).udef = False
                        crackObject(Crac_id).cracLibType = cmbCracManfForTF.SelectedItem
                        crackObject(Crac_id).cracLib = cracType.SelectedItem
                    End If


                End If


                Dim save_loc As Integer

                save_loc = crackObject(Crac_id).loc

                Dim oldlen, oldwdth As Double

                ' These are the graphic's width and height before the library update. The
                ' alignment step further down picks X when the width is greater than the height.
                oldwdth = crackObject(Crac_id).crackGraphicObject.Width
                oldlen = crackObject(Crac_id).crackGraphicObject.Height


                Dim lnt As Double
                Dim lnu As Integer


                ' CDbl raises an exception when the text is not numeric. returntofeetindex
                ' converts the value using the unit combo's index.
                lnt = returntofeetindex(CDbl(editCrackLenInput.Text), editCracklenUnit.SelectedIndex)
                lnu = editCracklenUnit.SelectedIndex

                Dim wt As Double
                Dim wu As Integer


                wt = returntofeetindex(CDbl(editCrackWidInput.Text), editCrackWidUnit.SelectedIndex)
                wu = editCrackWidUnit.SelectedIndex

                Dim curr_Len, curr_Wd As Integer

                Dim cur_Align_new As Boolean

                If lnt < wt Then
                    '  in new parameters width is along x axis
                    cur_Align_new = True
                Else
                    cur_Align_new = True
                    '   ' in new parameters width is along z axis
                End If


                If CracFLowType.SelectedItem.ToString.ToLower = "frontflow" Then
                    ' The library lookup uses the same three flow and floor cases as above, with
                    ' cracType.SelectedItem as the name.
                    updateCRACFromLib(cracType.SelectedItem, cmbCrackManfForFF.SelectedItem)

                ElseIf (CracFLowType.SelectedItem.ToString.ToLower = "downflow") And raisedFloor.Checked = True Then
                    updateCRACFromLib(cracType.SelectedItem, cracManf.SelectedItem)
                End If

                If nonRaisedFloor.Checked Then
                    If cmbNonRaiseCracFlowType.SelectedItem.ToString.ToLower = "topflow" Then
                        updateCRACFromLib(cracType.SelectedItem, cmbCracManfForTF.SelectedItem)
                    End If
                End If



                ' These values are read after updateCRACFromLib. Storing a Double in an Integer
                ' rounds it to the nearest whole number, with halves going to even: 5.5 becomes 6
                ' and 4.5 becomes 4.
                curr_Len = returntofeetindex(CDbl(editCrackLenInput.Text), editCracklenUnit.SelectedIndex)
                curr_Wd = returntofeetindex(CDbl(editCrackWidInput.Text), editCrackWidUnit.SelectedIndex)

                crackObject(Crac_id).loc = 1

                ''''/////When a CRAC object is new we don't delete and rebuild it's object the
                'porperty of the crac like its height or width, flow type can change depending upon the other prpeterty... the change in its dimension
                'or orientation is handled in the change*() function like change crac, change rack ...

                If Not crackObject(Crac_id).udef Then

                    ' Only library units (udef False) have their helper graphics rebuilt and their
                    ' inlet and outlet specs copied. A unit still marked user-defined skips
                    ' straight to enableInputsforCRAC(False).
                    If Not crackObject(Crac_id).statObject Is Nothing Then
                        DesignSurface1.DeleteObject(crackObject(Crac_id).statObject)
                    End If

                    If Not crackObject(Crac_id).dirObject Is Nothing Then
                        DesignSurface1.DeleteObject(crackObject(Crac_id).dirObject)
                    End If


                    If Not crackObject(Crac_id).recObject Is Nothing Then
                        DesignSurface1.DeleteObject(crackObject(Crac_id).recObject)
                    End If

                    If Not crackObject(Crac_id).makeText Is Nothing Then
                        DesignSurface1.DeleteObject(crackObject(Crac_id).makeText)
                    End If

                    ' Called at the selected object's current position once the old helper
                    ' graphics are gone.
                    recentCrackUpdate(DesignSurface1.SelectedObject.X, DesignSurface1.SelectedObject.Y)


                    '''here the number of input and output should also be updated.
                    crackObject(Crac_id).inl.num = CracInletSpeciModule.inlet_num
                    ' These are the same inlet copy steps as in the "New" path: count, size and
                    ' units first, then the offset arrays are resized and filled.
                    crackObject(Crac_id).inl.len = CracInletSpeciModule.inlet_len
                    crackObject(Crac_id).inl.wid = CracInletSpeciModule.inlet_wid
                    crackObject(Crac_id).inl.lunit = CracInletSpeciModule.inlet_lunit
                    crackObject(Crac_id).inl.wunit = CracInletSpeciModule.inlet_wunit
                    ReDim crackObject(Crac_id).inl.offx(crackObject(Crac_id).inl.num)
                    ReDim crackObject(Crac_id).inl.offxu(crackObject(Crac_id).inl.num)
                    ReDim crackObject(Crac_id).inl.offz(crackObject(Crac_id).inl.num)
                    ReDim crackObject(Crac_id).inl.offzu(crackObject(Crac_id).inl.num)

                    Dim in_ctr As Integer

                    For in_ctr = 0 To crackObject(Crac_id).inl.num - 1
                        crackObject(Crac_id).inl.offx(in_ctr) = CracInletSpeciModule.inlet_offx(in_ctr)
                        crackObject(Crac_id).inl.offz(in_ctr) = CracInletSpeciModule.inlet_offz(in_ctr)
                        crackObject(Crac_id).inl.offxu(in_ctr) = CracInletSpeciModule.inlet_offxu(in_ctr)
                        crackObject(Crac_id).inl.offzu(in_ctr) = CracInletSpeciModule.inlet_offzu(in_ctr)
                    Next


                    '''here the number of input and output should also be updated.

                    crackObject(Crac_id).out.num = CracInletSpeciModule.outlet_num
                    ' The outlet copy matches the one in the "New" path.
                    crackObject(Crac_id).out.len = CracInletSpeciModule.outlet_len
                    crackObject(Crac_id).out.wid = CracInletSpeciModule.outlet_wid
                    crackObject(Crac_id).out.lunit = CracInletSpeciModule.outlet_lunit
                    crackObject(Crac_id).out.wunit = CracInletSpeciModule.outlet_wunit
                    ReDim crackObject(Crac_id).out.offx(crackObject(Crac_id).out.num)
                    ReDim crackObject(Crac_id).out.offxu(crackObject(Crac_id).out.num)
                    ReDim crackObject(Crac_id).out.offz(crackObject(Crac_id).out.num)
                    ReDim crackObject(Crac_id).out.offzu(crackObject(Crac_id).out.num)

                    For in_ctr = 0 To crackObject(Crac_id).out.num - 1
                        crackObject(Crac_id).out.offx(in_ctr) = CracInletSpeciModule.outlet_offx(in_ctr)
                        crackObject(Crac_id).out.offz(in_ctr) = CracInletSpeciModule.outlet_offz(in_ctr)
                        crackObject(Crac_id).out.offxu(in_ctr) = CracInletSpeciModule.outlet_offxu(in_ctr)
                        crackObject(Crac_id).out.offzu(in_ctr) = CracInletSpeciModule.outlet_offzu(in_ctr)
                    Next

                    ' change the module to original value
                    CracLibModule.cracLib = [ctype]
                    ' CracLibModule is left holding the chosen type name together with the
                    ' cracManf selection, whichever combo supplied the type above.
                    CracLibModule.cracLibtype = cracManf.SelectedItem

                    ' The choice is based on the size read before the library update, as in the
                    ' "New" path.
                    If oldwdth > oldlen Then
                        alignXBttn_Click(sender, e)

                    Else
                        alignZBttn_Click(sender, e)
                    End If

                    changeMyCRAC()

                    ' changeMyCRAC runs before the panel refresh, following the same order as the
                    ' "New" path.
                    editCrackUpdate()

                End If

                ' After any non-"New" choice, the CRAC inputs are disabled whether or not the unit
                ' was rebuilt.
                enableInputsforCRAC(False)

            End If

        End If


        ' This final step runs even when nothing is selected: picking "New" enables the CRAC
        ' inputs, and any other item disables them.
        If cracType.SelectedItem = "New" Then
            enableInputsforCRAC(True)
        Else
            enableInputsforCRAC(False)
        End If


    End Sub


    ''' <summary>
    ''' Enter in the supply number box only applies the panel, and only while something is selected.
    ''' </summary>
    Private Sub editSupNum_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editSupNum.KeyDown
        If (e.KeyValue = Keys.Enter) Then

            If Not DesignSurface1.SelectedObject Is Nothing Then

                updateBttn_Click(sender, e)

            End If
        End If
    End Sub

    Private Sub editXDOStartX_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editXDOStartX.KeyDown
        If (e.KeyValue = Keys.Enter) Then

            If Not DesignSurface1.SelectedObject Is Nothing Then

                Dim startX As Double
                ' Only text that parses as a negative number is rejected. For example, "-2" shows
                ' the message, while "abc" fails TryParse and goes on to updateBttn_Click.
                If Double.TryParse(editXDOStartX.Text, startX) AndAlso startX < 0 Then
                    MsgBox("The input value for X Position of XDO unit can not be negative", MsgBoxStyle.Information)
                    ' The rejected value never reaches updateBttn_Click; editSupCoolUpdate runs in
                    ' its place.
                    editSupCoolUpdate()
                    Exit Sub
                End If

                updateBttn_Click(sender, e)

            End If
        End If

    End Sub

    Private Sub editXDOStartZ_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editXDOStartZ.KeyDown
        If (e.KeyValue = Keys.Enter) Then

            If Not DesignSurface1.SelectedObject Is Nothing Then

                Dim startZ As Double
                ' This check works the same way as the X check: text that does not parse is passed
                ' on unchanged.
                If Double.TryParse(editXDOStartZ.Text, startZ) AndAlso startZ < 0 Then
                    MsgBox("The input value for Z Position of XDO unit can not be negative", MsgBoxStyle.Information)
                    editSupCoolUpdate()
                    Exit Sub
                End If

                updateBttn_Click(sender, e)

            End If
        End If

    End Sub

    Private Sub editXDOStartY_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editXDOStartY.KeyDown
        If (e.KeyValue = Keys.Enter) Then

            If Not DesignSurface1.SelectedObject Is Nothing Then


                ' OrElse stops at a non-numeric text, so the comparison with 0, which converts the
                ' text to a number, runs only on numeric input.
                If Not IsNumeric(editXDOStartY.Text) OrElse editXDOStartY.Text < 0 Then
                    MsgBox("The input value for y Position of a XDO can not be negative", MsgBoxStyle.Information)
                    editSupCoolUpdate()
                    Exit Sub
                End If

                Dim supplyposY As Double
                Dim RoomHeightFt, PlenumT As Double
                Dim ReturnPosY As Double
                Dim extradiff As Double

                ' The supply height is the entered Y in feet plus 1.875, and the return height is
                ' the entered Y itself. Example with a 10 ft room and a 2 ft plenum: Y of 9 gives
                ' 10.875 and 9.
                supplyposY = returntofeetindex(CDbl(editXDOStartY.Text), editXDOStartYunit.SelectedIndex) + 1.875    '1.875 feet

                ReturnPosY = returntofeetindex(CDbl(editXDOStartY.Text), editXDOStartYunit.SelectedIndex)

                extradiff = 0.5

                RoomHeightFt = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)

                ' These are ratio tests, so heights that differ by less than 0.01% count as equal.
                ' The nested checks run only when the supply sits above the room height. For
                ' example, 1 - 10/10.875 is about 0.08, so the checks run.
                If (1 - RoomHeightFt / supplyposY > 0.0001) Then
                    PlenumT = returntofeetindex(objRoom.RetPlenumhtinput, objRoom.RetPlenumhtunit)

                    ' Rejects a supply above the room plus the return plenum. For example, 1 -
                    ' 12/10.875 is negative, so a supply at 10.875 ft passes.
                    If (1 - (RoomHeightFt + PlenumT) / supplyposY > 0.0001) Then
                        MsgBox("XDO unit can not be placed out of the Room.", MsgBoxStyle.Information, "CoolSim")
                        editSupCoolUpdate()
                        Exit Sub
                    End If

                    If (RoomHeightFt / ReturnPosY - 1 < 0) Then
                        MsgBox("Supply of XDO unit can not be placed above drop ceiling.", MsgBoxStyle.Information, "CoolSim")
                        editSupCoolUpdate()
                        Exit Sub
                    End If

                    ' The return must lie within 0.5 ft below the room height. For example, 9 is
                    ' less than 10 - 0.5 and is rejected, while 9.6 passes all three checks.
                    If (ReturnPosY < RoomHeightFt - extradiff) Then
                        MsgBox("Returns of XDO unit can not cut through drop ceiling.", MsgBoxStyle.Information, "CoolSim")
                        editSupCoolUpdate()
                        Exit Sub
                    End If
                End If

                updateBttn_Click(sender, e)

            End If
        End If


    End Sub

    ''' <summary>
    ''' Any change to the checkbox simply applies the panel while an object is selected.
    ''' </summary>
    Private Sub editXDOStatus_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not DesignSurface1.SelectedObject Is Nothing Then
            updateBttn_Click(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Name rules, applied in order: the name must not be empty, a leading digit becomes "C", the
    ''' name is cut to 11 characters, it must be unique after spaces become underscores, and then
    ''' spaces are replaced. The loop covers every index up to SupCool_count - 1, including
    ''' SupCool_id, so re-entering the object's current name gets the duplicate message.
    ''' </summary>
    Private Sub editSupName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editSupName.KeyDown

        If (e.KeyValue = Keys.Enter) Then

            If Not DesignSurface1.SelectedObject Is Nothing Then
                If editSupName.Text.Length = 0 Then
                    MsgBox("Name of supcool can not be empty, hence name is not changed", MsgBoxStyle.Information)
                    editSupName.Text = SupCoolobject(SupCool_id).name
                    Exit Sub
                End If

                Dim llop As Integer
                Dim nameCol As String

                nameCol = editSupName.Text

                ' Indexing the first character is possible because empty names were rejected
                ' above. For example, "7rack" becomes "Crack".
                If Char.IsDigit(nameCol(0)) Then
                    nameCol = "C" & nameCol.Substring(1)
                    editSupName.Text = nameCol
                End If

                If (nameCol.Length > 11) Then
                    ' Keeps the first 11 characters. For example, a 14-character name loses its
                    ' last 3.
                    nameCol = nameCol.Remove(11, (nameCol.Length - 11))
                    editSupName.Text = nameCol
                End If

                For llop = 0 To SupCool_count - 1
                    If editSupName.Text.Replace(" ", "_") = SupCoolobject(llop).name Then
                        MsgBox("This name is already associated with other object", MsgBoxStyle.Information)
                        editSupName.Text = SupCoolobject(SupCool_id).name
                        Exit Sub
                    End If
                Next

                ' Spaces become underscores only after the duplicate check, so the check reads
                ' them as underscores.
                editSupName.Text = editSupName.Text.Replace(" ", "_")

                ' The old entry is removed, the new name is added at the end of the list, and then
                ' it is selected.
                editsubobjInput.Items.Remove(editsubobjInput.SelectedItem)
                editsubobjInput.Items.Add(editSupName.Text)
                editsubobjInput.SelectedItem = editSupName.Text

                updateBttn_Click(sender, e)

            End If
        End If
    End Sub

    ''' <summary>
    ''' For model 0 and make 0, the flow direction list is rebuilt: alignment 0 offers +Z and -Z,
    ''' any other alignment offers +X and -X, and the first entry is selected. Every model then
    ''' applies the panel.
    ''' </summary>
    Private Sub editSupAlign_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles editSupAlign.SelectedIndexChanged
        If Not DesignSurface1.SelectedObject Is Nothing Then

            If editSupModel.SelectedIndex = 0 Then
                'vm_filter
                If editSupMake.SelectedIndex = 0 Then


                    If editSupAlign.SelectedIndex = 0 Then
                        editSupFlowDir.Items.Clear()
                        editSupFlowDir.Items.Add("+Z")
                        editSupFlowDir.Items.Add("-Z")
                        editSupFlowDir.SelectedIndex = 0
                    Else
                        editSupFlowDir.Items.Clear()
                        editSupFlowDir.Items.Add("+X")
                        editSupFlowDir.Items.Add("-X")
                        editSupFlowDir.SelectedIndex = 0
                    End If

                End If
            End If

            updateBttn_Click(sender, e)

        End If

    End Sub

    ''' <summary>
    ''' Moves the selected XDV next to the rack chosen in editXDVRackNum. It sets the alignment and
    ''' flow direction combos to match the rack, snaps the computed corner to the grid, and then
    ''' refreshes the panel.
    ''' </summary>
    Private Sub editXDVRackNum_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles editXDVRackNum.SelectedIndexChanged
        Dim XDVx, XDVy As Double
        Dim rack_name As String
        Dim ll As Integer
        Dim ID_r As Integer

        If Not DesignSurface1.SelectedObject Is Nothing Then

            rack_name = editXDVRackNum.SelectedItem

            ' Only racks whose flag is True are compared. If none match, ID_r keeps its default of
            ' 0 and rack 0 is used.
            For ll = 0 To rack_count - 1
                If rackObject(ll).flag = True Then
                    ' Parsed as (rack_name = name) = True, so this is a plain name comparison.
                    If rack_name = rackObject(ll).name = True Then
                        ID_r = ll
                        Exit For
                    End If
                End If
            Next

            ' below condition is used here because a new rack can be placed operiendation can be changed by choosing option align y
            'below

            ''//Was previously rack width was being used but since width and length there not being updated when
            'align is chnaged value was not getting entered... therefore rackHt and rackLen is being used in place of these
            Dim graphX, graphY As Double

            ' Alignment 0 sets up Z directions. With flowDir 0 the XDV sits one convertGraphLength
            ' above the rack's Y; with flowDir 1 it sits at Y plus Height minus 2.25 lengths. For
            ' example, with a length of 10, Y of 100 and Height of 30, these give 90 and 107.5.
            If rackObject(ID_r).rackAlign = 0 Then

                editSupAlign.SelectedIndex = 0

                editSupFlowDir.Items.Clear()
                editSupFlowDir.Items.Add("+Z")
                editSupFlowDir.Items.Add("-Z")


                If rackObject(ID_r).flowDir = 0 Then
                    editSupFlowDir.SelectedIndex = 1

                    graphX = rackObject(ID_r).rackGraphicobject.X
                    graphY = rackObject(ID_r).rackGraphicobject.Y - 1.0 * convertGraphLength

                End If

                ' A flowDir other than 0 or 1 leaves graphX and graphY at 0.
                If rackObject(ID_r).flowDir = 1 Then
                    editSupFlowDir.SelectedIndex = 0

                    graphX = rackObject(ID_r).rackGraphicobject.X
                    graphY = rackObject(ID_r).rackGraphicobject.Y + rackObject(ID_r).rackGraphicobject.Height - 2.25 * convertGraphLength
                End If
            Else

                ' Any other alignment works the same way along X: X minus one length for flowDir
                ' 0, or X plus Width minus 2.25 lengths for flowDir 1. The Y position is taken
                ' unchanged from the rack.
                editSupAlign.SelectedIndex = 1

                editSupFlowDir.Items.Clear()
                editSupFlowDir.Items.Add("+X")
                editSupFlowDir.Items.Add("-X")

                If rackObject(ID_r).flowDir = 0 Then
                    editSupFlowDir.SelectedIndex = 1

                    graphY = rackObject(ID_r).rackGraphicobject.Y
                    graphX = rackObject(ID_r).rackGraphicobject.X - 1.0 * convertGraphLength

                End If

                If rackObject(ID_r).flowDir = 1 Then

                    editSupFlowDir.SelectedIndex = 0


                    graphY = rackObject(ID_r).rackGraphicobject.Y
                    graphX = rackObject(ID_r).rackGraphicobject.X + rackObject(ID_r).rackGraphicobject.Width - 2.25 * convertGraphLength

                End If
            End If

            XDVx = graphX
            XDVy = graphY

            ' Each coordinate is converted to grid units from the origin, snapped, converted back,
            ' and then shifted by sdx or sdz. X passes 0 and Y passes 2 as snapToGrid's second
            ' argument.
            XDVx = snapToGrid(((XDVx - Origin_x) / convertGraphLength), 0) * convertGraphLength + Origin_x - sdx
            XDVy = snapToGrid(((XDVy - Origin_y) / convertGraphLength), 2) * convertGraphLength + Origin_y - sdz

            ' Moves the selected object to the snapped point, then reloads the panel from it.
            recentsupcoolupdate(XDVx, XDVy)
            editSupCoolUpdate()

        End If
    End Sub

    Private Sub editXDVStartX_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editXDVStartX.KeyDown
        If (e.KeyValue = Keys.Enter) Then

            If Not DesignSurface1.SelectedObject Is Nothing Then


                ' Uses the same IsNumeric-then-compare check as the XDO Y box.
                If Not IsNumeric(editXDVStartX.Text) OrElse editXDVStartX.Text < 0 Then
                    MsgBox("The input value for X Position of a XDV can not be negative", MsgBoxStyle.Information)
                    editSupCoolUpdate()
                    Exit Sub
                End If

                updateBttn_Click(sender, e)

            End If
        End If
    End Sub

    Private Sub editXDVStartZ_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editXDVStartZ.KeyDown
        If (e.KeyValue = Keys.Enter) Then

            If Not DesignSurface1.SelectedObject Is Nothing Then


                Dim startZ As Double
                If Double.TryParse(editXDVStartZ.Text, startZ) AndAlso startZ < 0 Then
                    MsgBox("The input value for Z Position of a XDV can not be negative", MsgBoxStyle.Information)
                    editSupCoolUpdate()
                    Exit Sub
                End If

                updateBttn_Click(sender, e)

            End If
        End If
    End Sub

    Private Sub editXDVStartY_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editXDVStartY.KeyDown
        If (e.KeyValue = Keys.Enter) Then

            If Not DesignSurface1.SelectedObject Is Nothing Then

                ' Unlike the X and Z boxes, non-numeric text here is rejected as well.
                If Not IsNumeric(editXDVStartY.Text) OrElse editXDVStartY.Text < 0 Then
                    MsgBox("The input value for y Position of a XDV can not be negative", MsgBoxStyle.Information)
                    editSupCoolUpdate()
                    Exit Sub
                End If

                Dim XDVPosY, RoomHeightFt As Double

                ' Adds 1.16 ft to the entered Y before comparing with the room height. For
                ' example, in a 10 ft room a Y of 9 gives 10.16, and 1 - 10/10.16 is about 0.016,
                ' so it is rejected. A Y of 8.84 gives exactly 10 and is accepted.
                XDVPosY = returntofeetindex(CDbl(editXDVStartY.Text), editXDVStartYunit.SelectedIndex) + 1.16
                RoomHeightFt = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)


                If (1 - RoomHeightFt / (XDVPosY) > 0.0001) Then

                    MsgBox("XDV unit can not be placed out of the Room.", MsgBoxStyle.Information, "CoolSim")
                    editSupCoolUpdate()
                    Exit Sub
                End If


                updateBttn_Click(sender, e)

            End If
        End If
    End Sub

    ''' <summary>
    ''' When stacking is turned on, the code computes the snapped center of the selected XDV, colors
    ''' the swatch AliceBlue and passes that center to findtheDistancexdv, without calling
    ''' updateBttn_Click. When stacking is turned off, the swatch goes back to RGB 70,130,180, the
    ''' panel is applied, and then it is refreshed.
    ''' </summary>
    Private Sub editXDVStacked_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles editXDVStacked.CheckedChanged
        'This condition of checking whether to update the object being edited or not is written here.
        'It is not tested yet, hence is condition is not being used.
        'Likewise it if any other property of these struct is changed then also, we need to compare.
        If Not DesignSurface1.SelectedObject Is Nothing Then
            Dim protectFromBttn As Boolean

            protectFromBttn = False
            If editXDVStacked.Checked Then
                'is  stacking is checked ( from flase to true)

                Dim pickXDVX, pickXDVY As Double

                pickXDVX = DesignSurface1.SelectedObject.X
                pickXDVY = DesignSurface1.SelectedObject.Y


                'The X,Y,Z location of XDV are saved using the point on to which it will be dropped.
                'but when it is placed the graphic x and y is set to the top left corner of the GOObject.
                'This fuction gets the x and y of the currentlyselcted center(XDV is centered on top of CRAC center).
                pickXDVX = snapToGrid(((pickXDVX - Origin_x - sdx) / convertGraphLength), 0) * convertGraphLength + Origin_x
                ' Here sdx and sdz are taken off before snapping and are not added back, unlike
                ' the rack placement, which subtracts them after snapping.
                pickXDVY = snapToGrid(((pickXDVY - Origin_y - sdz) / convertGraphLength), 2) * convertGraphLength + Origin_y

                ' Adding half the width and height turns the snapped top-left point into the
                ' object's center.
                pickXDVX += (DesignSurface1.SelectedObject.Width / 2)
                pickXDVY += (DesignSurface1.SelectedObject.Height / 2)

                editSupColor.BackColor = Color.AliceBlue

                findtheDistancexdv(pickXDVX, pickXDVY)


            Else    'if it is false from true
                editSupColor.BackColor = Color.FromArgb(255, 70, 130, 180)
                updateBttn_Click(sender, e)
                editSupCoolUpdate()
            End If


        End If
    End Sub

    ''' <summary>
    ''' Like the XDO status box, any change applies the panel while an object is selected.
    ''' </summary>
    Private Sub editXDVStatus_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not DesignSurface1.SelectedObject Is Nothing Then
            updateBttn_Click(sender, e)
        End If
    End Sub

End Class
