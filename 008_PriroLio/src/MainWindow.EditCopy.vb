Option Strict Off
Option Explicit On

Imports PriroLio.GraphicObjects


Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Works in one pass: a mode check with an optional save-as, the scratch save, the type lookup,
    ''' and then a single Select Case branch for the kind of the selected object. The shared editmcp
    ''' flag is cleared at the end unless the save-as Cancel path or the supcool branch leaves early
    ''' with Exit Sub.
    ''' </summary>
    Private Sub editCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editCopy.Click
        ' type_id starts at 0, so a Type string that matches none of the tests below leaves it at
        ' 0 and takes the room branch with its "not allowed" message. In the two multi-selection
        ' branches the same variable is reused as the loop index over the selection members, after
        ' the outer Select Case has already been entered.
        Dim type_id As Integer
        ' These locals are scratch slots whose meaning changes by branch: l_y holds a saved CRAC X
        ' position in the CRAC branch but a dialog Y offset in the cable and block branches, and
        ' m_x is the room height for a CRAC but the rack height for a rack. A branch reads only
        ' values it has set itself or that still hold their default of 0, so moving code between
        ' branches means rechecking every name it uses.
        Dim mc_x As Double, mc_y As Double, mc_z As Double
        Dim copynumber As Integer
        Dim c_x As Double, c_y As Double, c_z As Double
        Dim cp_number As Integer
        Dim fc_x As Double, fc_y As Double, fc_z As Double
        Dim fcp_number As Integer
        Dim h_x As Double, h_y As Double, h_z As Double
        Dim hcp_number As Integer

        Dim j_x As Double, j_y As Double, j_z As Double
        Dim jcp_number As Integer
        Dim k_x As Double, k_y As Double, k_z As Double
        Dim kcp_number As Integer
        Dim l_x As Double, l_y As Double, l_z As Double
        Dim lcp_number As Integer
        Dim m_x As Double, m_y As Double, m_z As Double
        Dim mcp_Number As Integer
        Dim n_x As Double, n_y As Double, n_z As Double
        Dim d_num As Double, n1_num As Double
        Dim clolr As System.Drawing.Color
        Dim s_x As Integer, s_y As Integer, s_z As Integer
        Dim n_num As Integer, k3_num As Integer
        Dim ll_num As Integer, pc_number As Integer, chp_number As Integer

        Dim inp_x As Double, inp_y As Double, inp_z As Double
        Dim i As Integer
        Dim r As Double, s As Double, t As Double, u As Double
        Dim name1 As String, name2 As String

        ' The selection is captured before the mode checks because the save-as path sets
        ' DesignSurface1.SelectedObject to Nothing before calling saveAsMenu_Click; the assignment
        ' after the checks puts this object back.
        Dim selectObj As GraphicObjects.GraphicObject
        selectObj = DesignSurface1.SelectedObject

        ' The save-as prompt appears only when something is selected, dis_mode1 is 0 and dis_mode2
        ' is not 0; in every other combination the handler goes straight to the scratch save and
        ' the copy dialog.
        If DesignSurface1.SelectedObject IsNot Nothing Then
            If dis_mode1 = 0 Then
                If dis_mode2 <> 0 Then
                    ' i receives the MsgBox result as an Integer; only MsgBoxResult.Ok counts as
                    ' acceptance, and any other result, including closing the box, takes the
                    ' Cancel path below.
                    i = MsgBox("The model will be modified, do you want to save it as a new model?", MsgBoxStyle.OkCancel, "CoolSim")
                    ' After save-as, the two mode fields return to 0 only
                    ' when fname changed, meaning a different file name came back from
                    ' saveAsMenu_Click. With the same name they stay at 2 and 1. In both cases the
                    ' method goes on to the copy.
                    If i = MsgBoxResult.Ok Then
                        ' name1 keeps fname from before the call and name2 takes it afterwards;
                        ' comparing the two is the only signal this handler uses to learn what
                        ' saveAsMenu_Click did to the file name.
                        dis_mode2 = 2
                        dis_mode1 = 1
                        name1 = fname
                        ' The selection, SimName and SimLoc are cleared before the save-as call.
                        ' The selection is restored from selectObj after the mode checks, while
                        ' SimName and SimLoc stay empty whichever name comes back.
                        DesignSurface1.SelectedObject = Nothing
                        SimName = ""
                        SimLoc = ""
                        saveAsMenu_Click(sender, e)
                        name2 = fname
                        If name1 <> name2 Then
                            dis_mode2 = 0
                            dis_mode1 = 0
                            SimName = ""
                            SimLoc = ""
                        End If
                    Else
                        ' On Cancel the copy is abandoned: the room graphic becomes the selection,
                        ' every edit tab control except the room one is hidden, the room editor is
                        ' refreshed and dis_mode2 is set to 1, and the handler exits without
                        ' reaching SaveTheScratch or any dialog.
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
                        ' Any dummyblock is removed from the design surface and the field is set
                        ' to Nothing, so after Cancel the form no longer refers to it.
                        If dummyblock IsNot Nothing Then
                            DesignSurface1.DeleteObject(dummyblock)
                            dummyblock = Nothing
                        End If

                        Exit Sub
                    End If
                End If
            End If
        End If

        ' Restores the selection captured at the start, which the save-as path clears; every Type
        ' test below reads DesignSurface1.SelectedObject.
        DesignSurface1.SelectedObject = selectObj
        ' SaveTheScratch runs before any copy dialog is shown, so it also runs when the user later
        ' cancels that dialog or has selected the room.
        SaveTheScratch()

        ' The tests are independent Ifs, each mapping one Type string to a branch number from 0 to
        ' 10. The Select Case below lists its branches in the order 0, 1, 10, 9, 2, 8, 6, 3, 7, 5,
        ' 4, not by number.
        If DesignSurface1.SelectedObject.Type = "ROOM" Then
            type_id = 0
        End If
        If DesignSurface1.SelectedObject.Type = "CRAC" Then
            type_id = 1
        End If
        If DesignSurface1.SelectedObject.Type = "RACK" Then
            type_id = 2
        End If
        If DesignSurface1.SelectedObject.Type = "TILE" Then
            type_id = 3
        End If
        If DesignSurface1.SelectedObject.Type = "BLOCK" Then
            type_id = 4
        End If
        If DesignSurface1.SelectedObject.Type = "BAFFLE" Then
            type_id = 5
        End If
        If DesignSurface1.SelectedObject.Type = "CABLE" Then
            type_id = 6
        End If
        If DesignSurface1.SelectedObject.Type = "GRILL" Then
            type_id = 7
        End If
        If DesignSurface1.SelectedObject.Type = "supcool" Then
            type_id = 8
        End If
        If DesignSurface1.SelectedObject.Type = "SELECT" Then
            type_id = 9
        End If
        If DesignSurface1.SelectedObject.Type = "SELECT2" Then
            type_id = 10
        End If

        ' Each kind shows CopyPanelForm for an offset and a copy count. mvorcp is a field that is set only
        ' when the dialog returns OK. After Cancel it keeps the previous command's choice, and the
        ' offsets and counts stay 0.
        Select Case type_id
            ' The room can be neither copied nor moved; this branch only shows the message and
            ' then falls through to the editmcp reset at the end.
            Case 0
                MsgBox(" Copy of Room is not allowed", MsgBoxStyle.Information)
            Case 1
                ' In the CRAC branch the dialog's Y distance box and unit list are disabled, so
                ' only the X and Z entries steer a move or copy, although the yDist text is still
                ' read into mc_y.
                If DesignSurface1.SelectedObject IsNot Nothing Then
                    Dim dialog As New CopyPanelForm
                    dialog.StartPosition = FormStartPosition.WindowsDefaultLocation

                    dialog.yDist.Enabled = False
                    dialog.yDistUnit.Enabled = False

                    If dialog.ShowDialog() = DialogResult.OK Then
                        mvorcp = dialog.mvBttn.Checked
                        ' With Option Strict Off, assigning the Text strings to Double variables
                        ' converts them implicitly; text that is not a number raises
                        ' InvalidCastException here, and the copy count text is converted to
                        ' Integer the same way.
                        mc_x = dialog.xDist.Text
                        mc_y = dialog.yDist.Text
                        mc_z = dialog.zDist.Text
                        Dim xunit As Integer = dialog.xDistUnit.SelectedIndex
                        Dim yunit As Integer = dialog.yDistUnit.SelectedIndex
                        Dim zunit As Integer = dialog.zDistUnit.SelectedIndex
                        ' returntofeetindex receives each entered value with its unit list's
                        ' SelectedIndex; every step after this treats the result as feet.
                        mc_x = returntofeetindex(mc_x, xunit)
                        mc_y = returntofeetindex(mc_y, yunit)
                        mc_z = returntofeetindex(mc_z, zunit)
                        ' Each axis subtracts its sdx, sdy or sdz share, scaled down by
                        ' convertGraphLength, before snapToGrid is applied with axis index 0, 1 or
                        ' 2. For example, with sdx 5 and convertGraphLength 10, an entry of 2 feet
                        ' becomes 1.5 before snapping.
                        mc_x = snapToGrid(mc_x - (sdx / convertGraphLength), 0)
                        mc_y = snapToGrid(mc_y - (sdy / convertGraphLength), 1)
                        mc_z = snapToGrid(mc_z - (sdz / convertGraphLength), 2)
                        copynumber = dialog.copyNum.Text
                        ' del_x, del_y and del_z keep the last snapped offsets in form fields;
                        ' only the CRAC, baffle and block branches set them, and the other
                        ' branches leave their earlier values in place.
                        del_x = mc_x
                        del_y = mc_y
                        del_z = mc_z
                    End If
                    ' The feet offsets are scaled into drawing units by convertGraphLength, and
                    ' both the move and the copy code divide by the same factor again before using
                    ' them; with a factor of 10, 1.5 feet becomes 15 and then 1.5 again.
                    c_x = mc_x * convertGraphLength
                    c_z = mc_z * convertGraphLength
                    c_y = mc_y * convertGraphLength
                    ' Move branch: the CRAC's X and Y boxes are shifted by the offset, the CRAC is
                    ' rebuilt and then tested, and the saved values are put back if the test
                    ' fails. After a Cancel that follows an earlier move choice, the offsets are
                    ' 0, so the CRAC is rebuilt in place and still tested.
                    If mvorcp = True Then
                        c_x = c_x / convertGraphLength
                        c_z = c_z / convertGraphLength
                        c_y = c_y / convertGraphLength
                        ' The feet offset is turned into the unit the CRAC's X position is stored
                        ' in; the factors 1, 12, 0.3048, 30.48 and 304.8 are those from feet to
                        ' feet, inches, metres, centimetres and millimetres. An offset of 2 feet
                        ' with Xunit 3 becomes 60.96, and an Xunit outside 0 to 4 leaves the feet
                        ' value as it is.
                        Select Case crackObject(Crac_id).Xunit
                            Case 0
                                c_x = 1 * c_x
                            Case 1
                                c_x = 12 * c_x
                            Case 2
                                c_x = (0.3048 * c_x)
                            Case 3
                                c_x = (30.48 * c_x)
                            Case 4
                                c_x = (304.8 * c_x)
                        End Select
                        ' The dialog's Z offset, not its Y offset, is converted with the CRAC's
                        ' Yunit and added to the CRAC Y box, so the dialog's Y entry plays no part
                        ' in a CRAC move.
                        Select Case crackObject(Crac_id).Yunit
                            Case 0
                                c_z = 1 * c_z
                            Case 1
                                c_z = 12 * c_z
                            Case 2
                                c_z = (0.3048 * c_z)
                            Case 3
                                c_z = (30.48 * c_z)
                            Case 4
                                c_z = (304.8 * c_z)
                        End Select
                        ' Each box text is read as a number, the offset is added and the sum is
                        ' written back as text; an X box at 100 with an offset of 60.96 ends at
                        ' 160.96. Box text that is not a number makes CDbl throw before anything
                        ' is rebuilt.
                        editCrackXInput.Text = CDbl(editCrackXInput.Text) + c_x
                        editCrackYInput.Text = CDbl(editCrackYInput.Text) + c_z

                        ' j_x and k_x are the selected graphic's offsets from Origin_x and
                        ' Origin_y, divided by convertGraphLength, and are the position passed to
                        ' recentCrackUpdate below.
                        j_x = ((DesignSurface1.SelectedObject.X - Origin_x) / convertGraphLength)
                        k_x = ((DesignSurface1.SelectedObject.Y - Origin_y) / convertGraphLength)

                        m_z = 0.0#
                        ' m_y is the CRAC height from the height box converted to feet, and m_x is
                        ' the room height in feet; adding m_z, which is 0, leaves the height
                        ' unchanged. Both feed the height test after the rebuild.
                        m_y = returnToFeet(editCrackHghInput.Text, CType(editCrackHghUnit.SelectedItem, String)) + m_z
                        m_x = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)

                        ' The CRAC's length, width, height, X and Y values and their unit indexes
                        ' are saved here so the edit boxes can be restored if the moved CRAC fails
                        ' the test; length and width are divided by convertGraphLength, while
                        ' height and positions are kept as stored.
                        h_x = (crackObject(Crac_id).Len) / convertGraphLength
                        j_z = crackObject(Crac_id).lenUnit
                        h_y = (crackObject(Crac_id).Wid) / convertGraphLength
                        k_z = crackObject(Crac_id).widUnit
                        h_z = crackObject(Crac_id).Hgh
                        l_x = crackObject(Crac_id).hghUnit
                        l_y = crackObject(Crac_id).XPos
                        l_z = crackObject(Crac_id).Xunit
                        n_x = crackObject(Crac_id).YPos
                        n_y = crackObject(Crac_id).Yunit
                        ' The four attached graphics, statObject, dirObject, recObject and
                        ' makeText, are removed from the surface before recentCrackUpdate is
                        ' called; each delete is guarded, so a CRAC lacking one of them skips only
                        ' that item.
                        If crackObject(Crac_id).statObject IsNot Nothing Then
                            DesignSurface1.DeleteObject(crackObject(Crac_id).statObject)
                        End If
                        If crackObject(Crac_id).dirObject IsNot Nothing Then
                            DesignSurface1.DeleteObject(crackObject(Crac_id).dirObject)
                        End If
                        If crackObject(Crac_id).recObject IsNot Nothing Then
                            DesignSurface1.DeleteObject(crackObject(Crac_id).recObject)
                        End If
                        If crackObject(Crac_id).makeText IsNot Nothing Then
                            DesignSurface1.DeleteObject(crackObject(Crac_id).makeText)
                        End If

                        recentCrackUpdate(j_x, k_x)
                        Dim insideCrac As GraphicObject

                        insideCrac = crackObject(Crac_id).crackGraphicObject

                        ' Pat is a shared path: Reset clears any earlier figure before the CRAC
                        ' rectangle is added, and the Region built from it is what intersect
                        ' tests. CInt rounds the Double coordinates to whole numbers, with .5
                        ' going to the nearest even value.
                        Pat.Reset()
                        Pat.AddRectangle(New Rectangle(CInt(insideCrac.X), CInt(insideCrac.Y), CInt(insideCrac.Width), CInt(insideCrac.Height)))

                        Dim myRegion As New Region(Pat)
                        ' The CRAC index goes in intersect's first id argument, with -1 in the
                        ' rest. The move is refused on a hit or when the CRAC is taller than the
                        ' room by more than one part in ten thousand: a room of 10 feet and a CRAC
                        ' of 12 give 1 - 10/12, about 0.167, so the move is rolled back, while 10
                        ' and 10 give 0 and pass. Or does not short-circuit, so the ratio is
                        ' always evaluated.
                        If intersect(myRegion, Crac_id, -1, -1, -1, -1, -1, -1, -1, copy_intersect) Or 1 - (m_x / m_y) > 0.0001 Then
                            MsgBox("The object is now out of the room. Please resize it before changing its orientation", MsgBoxStyle.Information)
                            ' The saved values and unit indexes are written back to the edit boxes
                            ' and lists, undoing the offset added above, before the CRAC is
                            ' rebuilt a second time.
                            editCrackLenInput.Text = h_x
                            editCracklenUnit.SelectedIndex = j_z
                            editCrackWidInput.Text = h_y
                            editCrackWidUnit.SelectedIndex = k_z
                            editCrackHghInput.Text = h_z
                            editCrackHghUnit.SelectedIndex = l_x
                            editCrackXInput.Text = l_y
                            editCrackXUnit.SelectedIndex = l_z
                            editCrackYInput.Text = n_x
                            editCrackYUnit.SelectedIndex = n_y
                            j_x = (l_y * convertGraphLength)
                            k_x = (n_x * convertGraphLength)

                            ' The position for the second rebuild is read again from the selected
                            ' graphic, and the attached graphics are deleted again, as before the
                            ' first recentCrackUpdate call.
                            j_x = ((DesignSurface1.SelectedObject.X - Origin_x) / convertGraphLength)
                            k_x = ((DesignSurface1.SelectedObject.Y - Origin_y) / convertGraphLength)
                            If IsNothing(crackObject(Crac_id).statObject) = False Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).statObject)
                            End If
                            If IsNothing(crackObject(Crac_id).dirObject) = False Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).dirObject)
                            End If
                            If crackObject(Crac_id).recObject IsNot Nothing Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).recObject)
                            End If
                            If IsNothing(crackObject(Crac_id).makeText) = False Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).makeText)
                            End If

                            recentCrackUpdate(j_x, k_x)
                            editCrackUpdate()
                        Else
                            editCrackUpdate()
                        End If
                    End If
                    ' Copy branch: the offsets, still scaled by convertGraphLength, are divided
                    ' back to feet and passed with the copy count to copyTheCRAC. After a move
                    ' mvorcp is still True, so this block is skipped.
                    If mvorcp = False Then
                        c_x = c_x / convertGraphLength
                        c_z = c_z / convertGraphLength
                        copyTheCRAC(crackObject(Crac_id).crackGraphicObject, c_x, c_z, copynumber)
                    End If
                End If

                ' Whichever way the branch went, and even after the dialog was cancelled, it ends
                ' with the source CRAC selected and its editor refreshed.
                DesignSurface1.SelectedObject = crackObject(Crac_id).crackGraphicObject
                editCrackUpdate()
            ' This branch copies each member of the SELECT2 multi-selection. mselectedobject holds
            ' the selected graphics, mselectobject2 and mselectobject3 hold entries at matching
            ' indexes, and mselectrect frames the group; the three local collections gather
            ' entries to drop once the loop is over.
            Case 10
                Dim mselectobject4 = New GraphicObjects.GraphicObjectCollection
                Dim mselectobject5 = New GraphicObjects.GraphicObjectCollection
                Dim mselectobject6 = New GraphicObjects.GraphicObjectCollection
                Dim dialog As New CopyPanelForm
                dialog.StartPosition = FormStartPosition.WindowsDefaultLocation
                dialog.yDist.Enabled = False
                dialog.yDistUnit.Enabled = False
                ' The branch does not read mvorcp after this, so members are copied whichever
                ' option was picked in the dialog.
                If dialog.ShowDialog() = DialogResult.OK Then
                    mvorcp = dialog.mvBttn.Checked
                    c_x = dialog.xDist.Text
                    c_y = dialog.yDist.Text
                    c_z = dialog.zDist.Text
                    Dim xunit As Integer = dialog.xDistUnit.SelectedIndex
                    Dim yunit As Integer = dialog.yDistUnit.SelectedIndex
                    Dim zunit As Integer = dialog.zDistUnit.SelectedIndex
                    c_x = returntofeetindex(c_x, xunit)
                    c_y = returntofeetindex(c_y, yunit)
                    c_z = returntofeetindex(c_z, zunit)
                    c_x = snapToGrid(c_x - (sdx / convertGraphLength), 0)
                    c_y = snapToGrid(c_y - (sdy / convertGraphLength), 1)
                    c_z = snapToGrid(c_z - (sdz / convertGraphLength), 2)
                    copynumber = dialog.copyNum.Text

                End If

                ' fc_x, fc_y and fc_z carry the snapped offsets through the rest of the branch.
                ' After Cancel they and copynumber stay 0, so every shift is 0 and each copy
                ' routine is still called with a count of 0.
                fc_x = c_x
                fc_y = c_y
                fc_z = c_z
                Dim index As Integer

                ' Every graphic in mselectobject3 is shifted by copynumber times the offset in
                ' drawing units, rectangles through X and Y and polygons point by point. With an X
                ' offset of 2 feet, 3 copies and convertGraphLength 10, each moves 60 units; the
                ' dialog's Z offset moves the drawing's Y.
                For cp_number = 0 To mselectobject3.Count - 1
                    If Not mselectobject3(cp_number).polygon Then
                        mselectobject3(cp_number).X = mselectobject3(cp_number).X + copynumber * fc_x * convertGraphLength
                        mselectobject3(cp_number).Y = mselectobject3(cp_number).Y + copynumber * fc_z * convertGraphLength
                    Else
                        For index = 0 To mselectobject3(cp_number).pts.Length - 1
                            mselectobject3(cp_number).pts(index).X = mselectobject3(cp_number).pts(index).X + copynumber * fc_x * convertGraphLength
                            mselectobject3(cp_number).pts(index).Y = mselectobject3(cp_number).pts(index).Y + copynumber * fc_z * convertGraphLength
                        Next
                    End If
                Next
                DesignSurface1.Invalidate()

                ' For each member, the matching record is found by name among records whose flag
                ' is set; it is selected, its editor refreshed, and its index stored in the kind's
                ' id field, which supplies the graphic for the copy call. If no flagged record has
                ' the name, the id keeps its earlier value and that record is copied instead.
                For type_id = 0 To mselectedobject.Count - 1
                    Select Case mselectedobject(type_id).Type
                        Case "CRAC"
                            For index = 0 To crack_count - 1
                                If crackObject(index).flag Then
                                    If mselectedobject(type_id).Name = crackObject(index).name Then
                                        DesignSurface1.SelectedObject = crackObject(index).crackGraphicObject
                                        editCrackUpdate()
                                        Crac_id = index
                                        Exit For
                                    End If
                                End If
                            Next
                            copyTheCRAC(crackObject(Crac_id).crackGraphicObject, fc_x, fc_z, copynumber)

                            ' After the copy call, the record at crack_count - 1 is checked. When
                            ' its flag is set, its graphic replaces the member in mselectedobject
                            ' and its Type and Name are copied onto the matching mselectobject2
                            ' and mselectobject3 entries, so the selection follows that record;
                            ' when the flag is clear, the three entries are queued for removal.
                            If crackObject(crack_count - 1).flag = True Then
                                mselectobject2(type_id).Type = crackObject(crack_count - 1).crackGraphicObject.Type
                                mselectobject2(type_id).Name = crackObject(crack_count - 1).crackGraphicObject.Name
                                mselectobject3(type_id).Type = crackObject(crack_count - 1).crackGraphicObject.Type
                                mselectobject3(type_id).Name = crackObject(crack_count - 1).crackGraphicObject.Name
                                mselectedobject(type_id) = crackObject(crack_count - 1).crackGraphicObject
                                DesignSurface1.SelectedObject = mselectrect
                            Else
                                ' Removal is only queued here, because taking entries out of
                                ' mselectedobject inside this For loop would shift later indexes
                                ' and break the parallel lookups into mselectobject2 and
                                ' mselectobject3.
                                mselectobject4.Add(mselectedobject(type_id))
                                mselectobject5.Add(mselectobject2(type_id))
                                mselectobject6.Add(mselectobject3(type_id))
                            End If
                        Case "RACK"
                            For index = 0 To rack_count - 1
                                If rackObject(index).flag Then
                                    If mselectedobject(type_id).Name = rackObject(index).name Then
                                        DesignSurface1.SelectedObject = rackObject(index).rackGraphicobject
                                        editrackUpdate()
                                        Rack_id = index
                                        Exit For
                                    End If
                                End If
                            Next
                            copyTheRack(rackObject(Rack_id).rackGraphicobject, fc_x, fc_z, copynumber)
                            ' The rack, tile, supcool, grill, cable, baffle and block cases repeat
                            ' the CRAC pattern with their own arrays, counts, id fields, editor
                            ' refresh and copy routine.
                            If rackObject(rack_count - 1).flag Then
                                mselectobject2(type_id).Type = rackObject(rack_count - 1).rackGraphicobject.Type
                                mselectobject2(type_id).Name = rackObject(rack_count - 1).rackGraphicobject.Name
                                mselectobject3(type_id).Type = rackObject(rack_count - 1).rackGraphicobject.Type
                                mselectobject3(type_id).Name = rackObject(rack_count - 1).rackGraphicobject.Name
                                mselectedobject(type_id) = rackObject(rack_count - 1).rackGraphicobject
                                DesignSurface1.SelectedObject = mselectrect
                            Else
                                mselectobject4.Add(mselectedobject(type_id))
                                mselectobject5.Add(mselectobject2(type_id))
                                mselectobject6.Add(mselectobject3(type_id))
                            End If
                        Case "TILE"
                            For index = 0 To tile_count - 1
                                If tileobject(index).flag Then
                                    If mselectedobject(type_id).Name = tileobject(index).name Then
                                        DesignSurface1.SelectedObject = tileobject(index).tileGraphicobject
                                        editTileUpdate()
                                        Tile_id = index
                                        Exit For
                                    End If
                                End If
                            Next
                            copyTheTile(tileobject(Tile_id).tileGraphicobject, fc_x, fc_z, copynumber)
                            If tileobject(tile_count - 1).flag Then
                                mselectobject2(type_id).Type = tileobject(tile_count - 1).tileGraphicobject.Type
                                mselectobject2(type_id).Name = tileobject(tile_count - 1).tileGraphicobject.Name
                                mselectobject3(type_id).Type = tileobject(tile_count - 1).tileGraphicobject.Type
                                mselectobject3(type_id).Name = tileobject(tile_count - 1).tileGraphicobject.Name
                                mselectedobject(type_id) = tileobject(tile_count - 1).tileGraphicobject
                                DesignSurface1.SelectedObject = mselectrect
                            Else
                                mselectobject4.Add(mselectedobject(type_id))
                                mselectobject5.Add(mselectobject2(type_id))
                                mselectobject6.Add(mselectobject3(type_id))
                            End If
                        Case "supcool"
                            For index = 0 To SupCool_count - 1
                                If SupCoolobject(index).flag Then
                                    If mselectedobject(type_id).Name = SupCoolobject(index).name Then
                                        DesignSurface1.SelectedObject = SupCoolobject(index).SupCoolGraphicobject
                                        editSupCoolUpdate()
                                        SupCool_id = index
                                        Exit For
                                    End If
                                End If
                            Next
                            ' copytheSupCool receives 0.0 as its third offset here, as
                            ' copyTheBlock does below, while copyTheBaffle receives fc_y.
                            copytheSupCool(SupCoolobject(SupCool_id).SupCoolGraphicobject, fc_x, fc_z, 0.0, copynumber)
                            If SupCoolobject(SupCool_count - 1).flag Then
                                mselectobject2(type_id).Type = SupCoolobject(SupCool_count - 1).SupCoolGraphicobject.Type
                                mselectobject2(type_id).Name = SupCoolobject(SupCool_count - 1).SupCoolGraphicobject.Name
                                mselectobject3(type_id).Type = SupCoolobject(SupCool_count - 1).SupCoolGraphicobject.Type
                                mselectobject3(type_id).Name = SupCoolobject(SupCool_count - 1).SupCoolGraphicobject.Name
                                mselectedobject(type_id) = SupCoolobject(SupCool_count - 1).SupCoolGraphicobject
                                DesignSurface1.SelectedObject = mselectrect
                            Else
                                mselectobject4.Add(mselectedobject(type_id))
                                mselectobject5.Add(mselectobject2(type_id))
                                mselectobject6.Add(mselectobject3(type_id))
                            End If
                        Case "GRILL"
                            For index = 0 To gril_count - 1
                                If grilobject(index).flag Then
                                    If mselectedobject(type_id).Name = grilobject(index).name Then
                                        DesignSurface1.SelectedObject = grilobject(index).grilGraphicobject
                                        editGrilUpdate()
                                        Gril_id = index
                                        Exit For
                                    End If
                                End If
                            Next
                            copyTheGrill(grilobject(Gril_id).grilGraphicobject, fc_x, fc_z, copynumber)
                            If grilobject(gril_count - 1).flag Then
                                mselectobject2(type_id).Type = grilobject(gril_count - 1).grilGraphicobject.Type
                                mselectobject2(type_id).Name = grilobject(gril_count - 1).grilGraphicobject.Name
                                mselectobject3(type_id).Type = grilobject(gril_count - 1).grilGraphicobject.Type
                                mselectobject3(type_id).Name = grilobject(gril_count - 1).grilGraphicobject.Name
                                mselectedobject(type_id) = grilobject(gril_count - 1).grilGraphicobject
                                DesignSurface1.SelectedObject = mselectrect
                            Else
                                mselectobject4.Add(mselectedobject(type_id))
                                mselectobject5.Add(mselectobject2(type_id))
                                mselectobject6.Add(mselectobject3(type_id))
                            End If
                        Case "CABLE"
                            For index = 0 To cable_count - 1
                                If cableObject(index).flag Then
                                    If mselectedobject(type_id).Name = cableObject(index).name Then
                                        DesignSurface1.SelectedObject = cableObject(index).cablegraphicobject
                                        editcableUpdate()
                                        Cable_id = index
                                        Exit For
                                    End If
                                End If
                            Next
                            copyTheCable(cableObject(Cable_id).cablegraphicobject, fc_x, fc_z, copynumber)
                            If cableObject(cable_count - 1).flag Then
                                mselectobject2(type_id).Type = cableObject(cable_count - 1).cablegraphicobject.Type
                                mselectobject2(type_id).Name = cableObject(cable_count - 1).cablegraphicobject.Name
                                mselectobject3(type_id).Type = cableObject(cable_count - 1).cablegraphicobject.Type
                                mselectobject3(type_id).Name = cableObject(cable_count - 1).cablegraphicobject.Name
                                mselectedobject(type_id) = cableObject(cable_count - 1).cablegraphicobject
                                DesignSurface1.SelectedObject = mselectrect
                            Else
                                mselectobject4.Add(mselectedobject(type_id))
                                mselectobject5.Add(mselectobject2(type_id))
                                mselectobject6.Add(mselectobject3(type_id))
                            End If
                        Case "BAFFLE"
                            For index = 0 To arlBaffleObject.Count - 1
                                If arlBaffleObject(index).flag Then
                                    If mselectedobject(type_id).Name = arlBaffleObject(index).name Then
                                        DesignSurface1.SelectedObject = arlBaffleObject(index).bafflerecObject
                                        editBaffleupdate()
                                        Baffle_id = index
                                        Exit For
                                    End If
                                End If
                            Next
                            copyTheBaffle(arlBaffleObject(Baffle_id).bafflerecObject, fc_x, fc_z, fc_y, copynumber)
                            If arlBaffleObject(baffle_count - 1).flag Then
                                mselectobject2(type_id).Type = arlBaffleObject(baffle_count - 1).bafflerecObject.Type
                                mselectobject2(type_id).Name = arlBaffleObject(baffle_count - 1).bafflerecObject.Name
                                mselectobject3(type_id).Type = arlBaffleObject(baffle_count - 1).bafflerecObject.Type
                                mselectobject3(type_id).Name = arlBaffleObject(baffle_count - 1).bafflerecObject.Name
                                mselectedobject(type_id) = arlBaffleObject(baffle_count - 1).bafflerecObject
                                DesignSurface1.SelectedObject = mselectrect
                            Else
                                mselectobject4.Add(mselectedobject(type_id))
                                mselectobject5.Add(mselectobject2(type_id))
                                mselectobject6.Add(mselectobject3(type_id))
                            End If
                        Case "BLOCK"
                            For index = 0 To block_count - 1
                                If blockObject(index).flag Then
                                    If mselectedobject(type_id).Name = blockObject(index).name Then
                                        DesignSurface1.SelectedObject = blockObject(index).blockgraphicobject
                                        editblockupdate()
                                        Block_id = index
                                        Exit For
                                    End If
                                End If
                            Next
                            copyTheBlock(blockObject(Block_id).blockgraphicobject, fc_x, fc_z, 0.0, copynumber)
                            If blockObject(block_count - 1).flag Then
                                mselectobject2(type_id).Type = blockObject(block_count - 1).blockgraphicobject.Type
                                mselectobject2(type_id).Name = blockObject(block_count - 1).blockgraphicobject.Name
                                mselectobject3(type_id).Type = blockObject(block_count - 1).blockgraphicobject.Type
                                mselectobject3(type_id).Name = blockObject(block_count - 1).blockgraphicobject.Name
                                mselectedobject(type_id) = blockObject(block_count - 1).blockgraphicobject
                                DesignSurface1.SelectedObject = mselectrect
                            Else
                                mselectobject4.Add(mselectedobject(type_id))
                                mselectobject5.Add(mselectobject2(type_id))
                                mselectobject6.Add(mselectobject3(type_id))
                            End If
                    End Select
                Next
                ' The queued entries are removed only now, when the loop no longer indexes these
                ' collections; each Remove call is given the entry object itself, not an index.
                If mselectobject4.Count > 0 Then
                    For index = 0 To mselectobject4.Count - 1
                        mselectedobject.Remove(mselectobject4(index))
                    Next
                End If
                If mselectobject5.Count > 0 Then
                    For index = 0 To mselectobject5.Count - 1
                        mselectobject2.Remove(mselectobject5(index))
                    Next
                End If
                ' Entries dropped from mselectobject3 are also deleted from the design surface,
                ' because those graphics are drawn there.
                If mselectobject6.Count > 0 Then
                    For index = 0 To mselectobject6.Count - 1
                        mselectobject3.Remove(mselectobject6(index))
                        DesignSurface1.DeleteObject(mselectobject6(index))
                    Next
                End If
                ' mselectrect is moved by the same total shift as the member graphics so the frame
                ' stays around the group. init_x and init_z end with mselectrect's position; the
                ' first pair of assignments reads the same object through SelectedObject.
                DesignSurface1.SelectedObject = mselectrect
                mselectrect.X = mselectrect.X + copynumber * fc_x * convertGraphLength
                mselectrect.Y = mselectrect.Y + copynumber * fc_z * convertGraphLength
                init_x = DesignSurface1.SelectedObject.X
                init_z = DesignSurface1.SelectedObject.Y
                init_x = mselectrect.X
                init_z = mselectrect.Y
                ' Each remaining mselectobject3 graphic is deleted and added again, which puts it
                ' at the end of drawingObjects, after anything the copy routines added.
                For cp_number = 0 To mselectobject3.Count - 1
                    DesignSurface1.DeleteObject(mselectobject3(cp_number))
                    DesignSurface1.drawingObjects.Add(mselectobject3(cp_number))
                Next
                DesignSurface1.Invalidate()

                ' While members remain, mselectrect is moved to the end of drawingObjects as well,
                ' but only if it is already in that list; with no members left, the frame is
                ' removed from the surface.
                If mselectedobject.Count > 0 Then
                    If DesignSurface1.drawingObjects.Contains(mselectrect) Then
                        DesignSurface1.DeleteObject(mselectrect)
                        DesignSurface1.drawingObjects.Add(mselectrect)
                    End If
                    DesignSurface1.Invalidate()
                Else
                    DesignSurface1.DeleteObject(mselectrect)
                    DesignSurface1.Invalidate()
                End If
            ' This branch does for the SELECT multi-selection what the SELECT2 branch does, step
            ' for step, using selectedObject, selectobject2, selectobject3, selectRect, the h_
            ' offsets and fcp_number as the count, and it likewise never reads mvorcp after the
            ' dialog.
            Case 9
                Dim selectobject4 = New GraphicObjects.GraphicObjectCollection
                Dim selectobject5 = New GraphicObjects.GraphicObjectCollection
                Dim selectobject6 = New GraphicObjects.GraphicObjectCollection
                Dim dialog As New CopyPanelForm
                dialog.StartPosition = FormStartPosition.WindowsDefaultLocation
                dialog.yDist.Enabled = False
                dialog.yDistUnit.Enabled = False
                If dialog.ShowDialog() = DialogResult.OK Then
                    mvorcp = dialog.mvBttn.Checked
                    fc_x = dialog.xDist.Text
                    fc_y = dialog.yDist.Text
                    fc_z = dialog.zDist.Text
                    Dim xunit As Integer = dialog.xDistUnit.SelectedIndex
                    Dim yunit As Integer = dialog.yDistUnit.SelectedIndex
                    Dim zunit As Integer = dialog.zDistUnit.SelectedIndex
                    fc_x = returntofeetindex(fc_x, xunit)
                    fc_y = returntofeetindex(fc_y, yunit)
                    fc_z = returntofeetindex(fc_z, zunit)
                    fc_x = snapToGrid(fc_x - (sdx / convertGraphLength), 0)
                    fc_y = snapToGrid(fc_y - (sdy / convertGraphLength), 1)
                    fc_z = snapToGrid(fc_z - (sdz / convertGraphLength), 2)
                    fcp_number = dialog.copyNum.Text
                End If
                ' h_x, h_y and h_z take the snapped offsets. After Cancel, fc_ and fcp_number keep
                ' their initial 0, so nothing moves and each copy call gets a count of 0, yet the
                ' last-record check below still replaces or queues every member.
                h_x = fc_x
                h_y = fc_y
                h_z = fc_z
                Dim index2 As Integer

                ' The graphics in selectobject3 move by fcp_number times the offset in drawing
                ' units, rectangles through X and Y and polygons point by point; after 4 copies at
                ' 1.5 feet with convertGraphLength 10 they sit 60 units further on.
                For chp_number = 0 To selectobject3.Count - 1
                    If Not selectobject3(chp_number).polygon Then
                        selectobject3(chp_number).X = selectobject3(chp_number).X + fcp_number * h_x * convertGraphLength
                        selectobject3(chp_number).Y = selectobject3(chp_number).Y + fcp_number * h_z * convertGraphLength
                    Else
                        For index2 = 0 To selectobject3(chp_number).pts.Length - 1
                            selectobject3(chp_number).pts(index2).X = selectobject3(chp_number).pts(index2).X + fcp_number * h_x * convertGraphLength
                            selectobject3(chp_number).pts(index2).Y = selectobject3(chp_number).pts(index2).Y + fcp_number * h_z * convertGraphLength
                        Next
                    End If
                Next
                DesignSurface1.Invalidate()


                ' type_id is reused as the member index; the branch number it held is no longer
                ' needed.
                For type_id = 0 To selectedObject.Count - 1
                    Select Case selectedObject(type_id).Type
                        Case "CRAC"
                            For index2 = 0 To crack_count - 1
                                If crackObject(index2).flag Then
                                    If selectedObject(type_id).Name = crackObject(index2).name Then
                                        DesignSurface1.SelectedObject = crackObject(index2).crackGraphicObject
                                        editCrackUpdate()
                                        Crac_id = index2
                                        Exit For
                                    End If
                                End If
                            Next
                            ' Each kind's copy routine is given the feet offsets and fcp_number,
                            ' and its effect on the arrays is read back through the record at that
                            ' kind's count - 1.
                            copyTheCRAC(crackObject(Crac_id).crackGraphicObject, h_x, h_z, fcp_number)

                            If crackObject(crack_count - 1).flag = True Then
                                selectobject2(type_id).Type = crackObject(crack_count - 1).crackGraphicObject.Type
                                selectobject2(type_id).Name = crackObject(crack_count - 1).crackGraphicObject.Name
                                selectobject3(type_id).Type = crackObject(crack_count - 1).crackGraphicObject.Type
                                selectobject3(type_id).Name = crackObject(crack_count - 1).crackGraphicObject.Name
                                selectedObject(type_id) = crackObject(crack_count - 1).crackGraphicObject
                                DesignSurface1.SelectedObject = selectRect
                            Else
                                selectobject4.Add(selectedObject(type_id))
                                selectobject5.Add(selectobject2(type_id))
                                selectobject6.Add(selectobject3(type_id))
                            End If
                        Case "RACK"
                            For index2 = 0 To rack_count - 1
                                If rackObject(index2).flag Then
                                    If selectedObject(type_id).Name = rackObject(index2).name Then
                                        DesignSurface1.SelectedObject = rackObject(index2).rackGraphicobject
                                        editrackUpdate()
                                        Rack_id = index2
                                        Exit For
                                    End If
                                End If
                            Next
                            copyTheRack(rackObject(Rack_id).rackGraphicobject, h_x, h_z, fcp_number)
                            If rackObject(rack_count - 1).flag Then
                                selectobject2(type_id).Type = rackObject(rack_count - 1).rackGraphicobject.Type
                                selectobject2(type_id).Name = rackObject(rack_count - 1).rackGraphicobject.Name
                                selectobject3(type_id).Type = rackObject(rack_count - 1).rackGraphicobject.Type
                                selectobject3(type_id).Name = rackObject(rack_count - 1).rackGraphicobject.Name
                                selectedObject(type_id) = rackObject(rack_count - 1).rackGraphicobject
                                DesignSurface1.SelectedObject = selectRect
                            Else
                                selectobject4.Add(selectedObject(type_id))
                                selectobject5.Add(selectobject2(type_id))
                                selectobject6.Add(selectobject3(type_id))
                            End If
                        Case "TILE"
                            For index2 = 0 To tile_count - 1
                                If tileobject(index2).flag Then
                                    If selectedObject(type_id).Name = tileobject(index2).name Then
                                        DesignSurface1.SelectedObject = tileobject(index2).tileGraphicobject
                                        editTileUpdate()
                                        Tile_id = index2
                                        Exit For
                                    End If
                                End If
                            Next
                            copyTheTile(tileobject(Tile_id).tileGraphicobject, h_x, h_z, fcp_number)
                            If tileobject(tile_count - 1).flag Then
                                selectobject2(type_id).Type = tileobject(tile_count - 1).tileGraphicobject.Type
                                selectobject2(type_id).Name = tileobject(tile_count - 1).tileGraphicobject.Name
                                selectobject3(type_id).Type = tileobject(tile_count - 1).tileGraphicobject.Type
                                selectobject3(type_id).Name = tileobject(tile_count - 1).tileGraphicobject.Name
                                selectedObject(type_id) = tileobject(tile_count - 1).tileGraphicobject
                                DesignSurface1.SelectedObject = selectRect
                            Else
                                selectobject4.Add(selectedObject(type_id))
                                selectobject5.Add(selectobject2(type_id))
                                selectobject6.Add(selectobject3(type_id))
                            End If
                        Case "supcool"
                            For index2 = 0 To SupCool_count - 1
                                If SupCoolobject(index2).flag Then
                                    If selectedObject(type_id).Name = SupCoolobject(index2).name Then
                                        DesignSurface1.SelectedObject = SupCoolobject(index2).SupCoolGraphicobject
                                        editSupCoolUpdate()
                                        SupCool_id = index2
                                        Exit For
                                    End If
                                End If
                            Next
                            copytheSupCool(SupCoolobject(SupCool_id).SupCoolGraphicobject, h_x, h_z, 0.0, fcp_number)
                            If SupCoolobject(SupCool_count - 1).flag Then
                                selectobject2(type_id).Type = SupCoolobject(SupCool_count - 1).SupCoolGraphicobject.Type
                                selectobject2(type_id).Name = SupCoolobject(SupCool_count - 1).SupCoolGraphicobject.Name
                                selectobject3(type_id).Type = SupCoolobject(SupCool_count - 1).SupCoolGraphicobject.Type
                                selectobject3(type_id).Name = SupCoolobject(SupCool_count - 1).SupCoolGraphicobject.Name
                                selectedObject(type_id) = SupCoolobject(SupCool_count - 1).SupCoolGraphicobject
                                DesignSurface1.SelectedObject = selectRect
                            Else
                                selectobject4.Add(selectedObject(type_id))
                                selectobject5.Add(selectobject2(type_id))
                                selectobject6.Add(selectobject3(type_id))
                            End If
                        Case "GRILL"
                            For index2 = 0 To gril_count - 1
                                If grilobject(index2).flag Then
                                    If selectedObject(type_id).Name = grilobject(index2).name Then
                                        DesignSurface1.SelectedObject = grilobject(index2).grilGraphicobject
                                        editGrilUpdate()
                                        Gril_id = index2
                                        Exit For
                                    End If
                                End If
                            Next
                            copyTheGrill(grilobject(Gril_id).grilGraphicobject, h_x, h_z, fcp_number)
                            If grilobject(gril_count - 1).flag Then
                                selectobject2(type_id).Type = grilobject(gril_count - 1).grilGraphicobject.Type
                                selectobject2(type_id).Name = grilobject(gril_count - 1).grilGraphicobject.Name
                                selectobject3(type_id).Type = grilobject(gril_count - 1).grilGraphicobject.Type
                                selectobject3(type_id).Name = grilobject(gril_count - 1).grilGraphicobject.Name
                                selectedObject(type_id) = grilobject(gril_count - 1).grilGraphicobject
                                DesignSurface1.SelectedObject = selectRect
                            Else
                                selectobject4.Add(selectedObject(type_id))
                                selectobject5.Add(selectobject2(type_id))
                                selectobject6.Add(selectobject3(type_id))
                            End If
                        Case "CABLE"
                            For index2 = 0 To cable_count - 1
                                If cableObject(index2).flag Then
                                    If selectedObject(type_id).Name = cableObject(index2).name Then
                                        DesignSurface1.SelectedObject = cableObject(index2).cablegraphicobject
                                        editcableUpdate()
                                        Cable_id = index2
                                        Exit For
                                    End If
                                End If
                            Next
                            copyTheCable(cableObject(Cable_id).cablegraphicobject, h_x, h_z, fcp_number)
                            If cableObject(cable_count - 1).flag Then
                                selectobject2(type_id).Type = cableObject(cable_count - 1).cablegraphicobject.Type
                                selectobject2(type_id).Name = cableObject(cable_count - 1).cablegraphicobject.Name
                                selectobject3(type_id).Type = cableObject(cable_count - 1).cablegraphicobject.Type
                                selectobject3(type_id).Name = cableObject(cable_count - 1).cablegraphicobject.Name
                                selectedObject(type_id) = cableObject(cable_count - 1).cablegraphicobject
                                DesignSurface1.SelectedObject = selectRect
                            Else
                                selectobject4.Add(selectedObject(type_id))
                                selectobject5.Add(selectobject2(type_id))
                                selectobject6.Add(selectobject3(type_id))
                            End If
                        Case "BAFFLE"
                            For index2 = 0 To arlBaffleObject.Count - 1
                                If arlBaffleObject(index2).flag Then
                                    If selectedObject(type_id).Name = arlBaffleObject(index2).name Then
                                        DesignSurface1.SelectedObject = arlBaffleObject(index2).bafflerecObject
                                        editBaffleupdate()
                                        Baffle_id = index2
                                        Exit For
                                    End If
                                End If
                            Next
                            ' copyTheBaffle is the only copy routine in this loop given the
                            ' vertical offset h_y; the supcool and block calls receive 0.0.
                            copyTheBaffle(arlBaffleObject(Baffle_id).bafflerecObject, h_x, h_z, h_y, fcp_number)
                            If arlBaffleObject(baffle_count - 1).flag Then
                                selectobject2(type_id).Type = arlBaffleObject(baffle_count - 1).bafflerecObject.Type
                                selectobject2(type_id).Name = arlBaffleObject(baffle_count - 1).bafflerecObject.Name
                                selectobject3(type_id).Type = arlBaffleObject(baffle_count - 1).bafflerecObject.Type
                                selectobject3(type_id).Name = arlBaffleObject(baffle_count - 1).bafflerecObject.Name
                                selectedObject(type_id) = arlBaffleObject(baffle_count - 1).bafflerecObject
                                DesignSurface1.SelectedObject = selectRect
                            Else
                                selectobject4.Add(selectedObject(type_id))
                                selectobject5.Add(selectobject2(type_id))
                                selectobject6.Add(selectobject3(type_id))
                            End If
                        Case "BLOCK"
                            For index2 = 0 To block_count - 1
                                If blockObject(index2).flag Then
                                    If selectedObject(type_id).Name = blockObject(index2).name Then
                                        DesignSurface1.SelectedObject = blockObject(index2).blockgraphicobject
                                        editblockupdate()
                                        Block_id = index2
                                        Exit For
                                    End If
                                End If
                            Next
                            copyTheBlock(blockObject(Block_id).blockgraphicobject, h_x, h_z, 0.0, fcp_number)
                            If blockObject(block_count - 1).flag Then
                                selectobject2(type_id).Type = blockObject(block_count - 1).blockgraphicobject.Type
                                selectobject2(type_id).Name = blockObject(block_count - 1).blockgraphicobject.Name
                                selectobject3(type_id).Type = blockObject(block_count - 1).blockgraphicobject.Type
                                selectobject3(type_id).Name = blockObject(block_count - 1).blockgraphicobject.Name
                                selectedObject(type_id) = blockObject(block_count - 1).blockgraphicobject
                                DesignSurface1.SelectedObject = selectRect
                            Else
                                selectobject4.Add(selectedObject(type_id))
                                selectobject5.Add(selectobject2(type_id))
                                selectobject6.Add(selectobject3(type_id))
                            End If
                    End Select
                Next

                ' Queued members are removed after the loop for the same reason as in the SELECT2
                ' branch, and the queued selectobject3 graphics are also deleted from the surface.
                If selectobject4.Count > 0 Then
                    For index2 = 0 To selectobject4.Count - 1
                        selectedObject.Remove(selectobject4(index2))
                    Next
                End If
                If selectobject5.Count > 0 Then
                    For index2 = 0 To selectobject5.Count - 1
                        selectobject2.Remove(selectobject5(index2))
                    Next
                End If
                If selectobject6.Count > 0 Then
                    For index2 = 0 To selectobject6.Count - 1
                        selectobject3.Remove(selectobject6(index2))
                        DesignSurface1.DeleteObject(selectobject6(index2))
                    Next
                End If
                ' selectRect moves by the same total shift as the members, and init_x and init_z
                ' are left at its new position.
                DesignSurface1.SelectedObject = selectRect
                selectRect.X = selectRect.X + fcp_number * h_x * convertGraphLength
                selectRect.Y = selectRect.Y + fcp_number * h_z * convertGraphLength
                init_x = DesignSurface1.SelectedObject.X
                init_z = DesignSurface1.SelectedObject.Y
                init_x = selectRect.X
                init_z = selectRect.Y
                ' Deleting and re-adding each remaining selectobject3 graphic puts it at the end
                ' of drawingObjects.
                For chp_number = 0 To selectobject3.Count - 1
                    DesignSurface1.DeleteObject(selectobject3(chp_number))
                    DesignSurface1.drawingObjects.Add(selectobject3(chp_number))
                Next
                DesignSurface1.Invalidate()


                ' selectRect is kept, and moved to the end of drawingObjects if it is there, while
                ' members remain; with none left it is removed from the surface.
                If selectedObject.Count > 0 Then
                    If DesignSurface1.drawingObjects.Contains(selectRect) Then
                        DesignSurface1.DeleteObject(selectRect)
                        DesignSurface1.drawingObjects.Add(selectRect)
                    End If
                    DesignSurface1.Invalidate()
                Else
                    DesignSurface1.DeleteObject(selectRect)
                    DesignSurface1.Invalidate()
                End If
            ' Rack branch. The dialog's Y entry is disabled, so the offset applies to the rack's X
            ' and Z position boxes for a move, or to X and Z for a copy.
            Case 2
                If DesignSurface1.SelectedObject IsNot Nothing Then
                    Dim dialog As New CopyPanelForm
                    dialog.StartPosition = FormStartPosition.WindowsDefaultLocation
                    dialog.yDist.Enabled = False
                    dialog.yDistUnit.Enabled = False
                    If dialog.ShowDialog() = DialogResult.OK Then
                        ' Only when the dialog is accepted and the rack's RackBuilderFlag is 0 is
                        ' the rack-builder checkbox cleared, its button disabled and editRacktype,
                        ' cableUnderRack and the two group boxes enabled.
                        If rackObject(Rack_id).RackBuilderFlag = 0 Then
                            chkRackBuilder.Checked = False
                            btnRackBuilder.Enabled = False
                            editRacktype.Enabled = True
                            GroupBox11.Enabled = True
                            cableUnderRack.Enabled = True
                            GroupBox31.Enabled = True
                        End If
                        mvorcp = dialog.mvBttn.Checked
                        h_x = dialog.xDist.Text
                        h_y = dialog.yDist.Text
                        h_z = dialog.zDist.Text
                        Dim xunit As Integer = dialog.xDistUnit.SelectedIndex
                        Dim yunit As Integer = dialog.yDistUnit.SelectedIndex
                        Dim zunit As Integer = dialog.zDistUnit.SelectedIndex
                        h_x = returntofeetindex(h_x, xunit)
                        h_y = returntofeetindex(h_y, yunit)
                        h_z = returntofeetindex(h_z, zunit)
                        h_x = snapToGrid(h_x - (sdx / convertGraphLength), 0)
                        h_y = snapToGrid(h_y - (sdy / convertGraphLength), 1)
                        h_z = snapToGrid(h_z - (sdz / convertGraphLength), 2)
                        hcp_number = dialog.copyNum.Text
                    End If
                    ' As in the CRAC branch, the feet offsets are scaled by convertGraphLength and
                    ' divided back in the move or copy block; after Cancel they are all 0.
                    j_x = h_x * convertGraphLength
                    j_y = h_y * convertGraphLength
                    j_z = h_z * convertGraphLength
                    If mvorcp = True Then
                        j_x = j_x / convertGraphLength
                        j_y = j_y / convertGraphLength
                        j_z = j_z / convertGraphLength
                        ' The rack's xPos, xunit, zPos and zunit are saved before the boxes
                        ' change, so a failed move can write them back.
                        l_y = rackObject(Rack_id).xPos
                        l_z = rackObject(Rack_id).xunit
                        n_x = rackObject(Rack_id).zPos
                        n_y = rackObject(Rack_id).zunit
                        ' The offset is converted into the rack's own X and Z units with the same
                        ' factor table as the CRAC; 1.5 feet with xunit 1 becomes 18.
                        Select Case rackObject(Rack_id).xunit
                            Case 0
                                j_x = 1 * j_x
                            Case 1
                                j_x = 12 * j_x
                            Case 2
                                j_x = (0.3048 * j_x)
                            Case 3
                                j_x = (30.48 * j_x)
                            Case 4
                                j_x = (304.8 * j_x)
                        End Select
                        Select Case rackObject(Rack_id).zunit
                            Case 0
                                j_z = 1 * j_z
                            Case 1
                                j_z = 12 * j_z
                            Case 2
                                j_z = (0.3048 * j_z)
                            Case 3
                                j_z = (30.48 * j_z)
                            Case 4
                                j_z = (304.8 * j_z)
                        End Select

                        ' The new box values are read back through returntofeetindex with each
                        ' box's unit index, then scaled and moved by the origin to give r and s in
                        ' drawing coordinates; an X box of 20 feet with a factor of 10 and
                        ' Origin_x 50 gives r = 250.
                        editRackXDistInput.Text = CDbl(editRackXDistInput.Text) + j_x
                        editRackZDistInput.Text = CDbl(editRackZDistInput.Text) + j_z
                        r = returntofeetindex(CDbl(editRackXDistInput.Text), editRackXDistUnit.SelectedIndex) * convertGraphLength + Origin_x
                        s = returntofeetindex(CDbl(editRackZDistInput.Text), editRackZDistUnit.SelectedIndex) * convertGraphLength + Origin_y

                        recentrackupdate(r, s)
                        Dim eroRec As RectangleGraphic
                        ' eroRec is a rectangle at the new drawing position with the rack
                        ' graphic's width and height; its bounds, rounded by CInt, become the
                        ' region that intersect tests.
                        t = rackObject(Rack_id).rackGraphicobject.Width
                        u = rackObject(Rack_id).rackGraphicobject.Height
                        eroRec = New GraphicObjects.RectangleGraphic(r, s, t, u)
                        eroRec.LineWidth = line_width / 5
                        eroRec.LineColor = Color.Black

                        Dim insideEquip As GraphicObject

                        insideEquip = eroRec

                        Pat.Reset()
                        Pat.AddRectangle(New Rectangle(CInt(insideEquip.X), CInt(insideEquip.Y), CInt(insideEquip.Width), CInt(insideEquip.Height)))
                        Dim myRegion As New Region(Pat)

                        ' Here m_x is the rack height from the height box in feet and m_y the room
                        ' height, the reverse of their roles in the CRAC branch, so the ratio
                        ' below is still room over object.
                        m_z = 0.0#
                        m_x = returntofeetindex(CDbl(editRackHgh.Text), editRackhunit.SelectedIndex) + m_z
                        m_y = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)

                        ' The rack index goes in intersect's fourth id argument. The height test
                        ' fails when the rack is taller than the room: a room of 10 and a rack of
                        ' 10.5 give 1 - 10/10.5, about 0.048, above 0.0001.
                        If intersect(myRegion, -1, -1, -1, Rack_id, -1, -1, -1, -1, copy_intersect) Or 1 - (m_y / m_x) > 0.0001 Then
                            MsgBox("The object is now out of the room. Please resize it before changing its orientation", MsgBoxStyle.Information)

                            ' The saved position and units are written back to the boxes, and
                            ' recentrackupdate is called again at the old drawing position,
                            ' undoing the move.
                            r = returntofeetindex(l_y, l_z) * convertGraphLength + Origin_x
                            s = returntofeetindex(n_x, n_y) * convertGraphLength + Origin_y
                            editRackZDistInput.Text = n_x
                            editRackZDistUnit.SelectedIndex = n_y
                            editRackXDistInput.Text = l_y
                            editRackXDistUnit.SelectedIndex = l_z

                            recentrackupdate(r, s)

                            t = rackObject(Rack_id).rackGraphicobject.Width
                            u = rackObject(Rack_id).rackGraphicobject.Height
                            eroRec = New GraphicObjects.RectangleGraphic(r, s, t, u)
                            eroRec.LineColor = Color.Black
                            eroRec.LineWidth = line_width / 5
                        End If
                    End If
                    ' Copy branch: the offsets go back to feet, copyTheRack receives X, Z and the
                    ' count, and the source rack is then selected again and its editor refreshed.
                    If mvorcp = False Then

                        j_x = j_x / convertGraphLength
                        j_y = j_y / convertGraphLength
                        j_z = j_z / convertGraphLength

                        copyTheRack(rackObject(Rack_id).rackGraphicobject, j_x, j_z, hcp_number)
                        DesignSurface1.SelectedObject = rackObject(Rack_id).rackGraphicobject
                        editrackUpdate()
                    End If
                End If
            ' The supcool branch leaves the dialog's Y entry enabled, so a vertical offset reaches
            ' copytheSupCool as its third argument.
            Case 8
                If DesignSurface1.SelectedObject IsNot Nothing Then

                    Dim dialog As New CopyPanelForm
                    dialog.StartPosition = FormStartPosition.WindowsDefaultLocation
                    If dialog.ShowDialog() = DialogResult.OK Then
                        mvorcp = dialog.mvBttn.Checked
                        k_x = dialog.xDist.Text
                        k_y = dialog.yDist.Text
                        k_z = dialog.zDist.Text
                        Dim xunit As Integer = dialog.xDistUnit.SelectedIndex
                        Dim yunit As Integer = dialog.yDistUnit.SelectedIndex
                        Dim zunit As Integer = dialog.zDistUnit.SelectedIndex
                        k_x = returntofeetindex(k_x, xunit)
                        k_y = returntofeetindex(k_y, yunit)
                        k_z = returntofeetindex(k_z, zunit)
                        k_x = snapToGrid(k_x - (sdx / convertGraphLength), 0)
                        k_y = snapToGrid(k_y - (sdy / convertGraphLength), 1)
                        k_z = snapToGrid(k_z - (sdz / convertGraphLength), 2)
                        jcp_number = dialog.copyNum.Text
                    End If
                    ' Scaling by convertGraphLength and dividing again returns the same feet
                    ' values.
                    j_x = k_x * convertGraphLength
                    j_y = k_y * convertGraphLength
                    j_z = k_z * convertGraphLength

                    j_x = j_x / convertGraphLength
                    j_y = j_y / convertGraphLength
                    j_z = j_z / convertGraphLength

                    ' This branch does not test mvorcp: copytheSupCool is called whichever option
                    ' was picked, and after Cancel it is called with a count of 0. Exit Sub then
                    ' skips the editmcp reset at the end, a flag this branch never sets.
                    copytheSupCool(SupCoolobject(SupCool_id).SupCoolGraphicobject, j_x, j_z, j_y, jcp_number)
                    DesignSurface1.SelectedObject = SupCoolobject(SupCool_id).SupCoolGraphicobject
                    editSupCoolUpdate()
                    Exit Sub
                End If
            ' The cable branch only copies; when the move option is picked, nothing changes after
            ' the dialog closes.
            Case 6
                If DesignSurface1.SelectedObject IsNot Nothing Then
                    Dim dialog As New CopyPanelForm
                    dialog.StartPosition = FormStartPosition.WindowsDefaultLocation

                    dialog.yDist.Enabled = False
                    dialog.yDistUnit.Enabled = False

                    If dialog.ShowDialog() = DialogResult.OK Then
                        mvorcp = dialog.mvBttn.Checked
                        l_x = dialog.xDist.Text
                        l_y = dialog.yDist.Text
                        l_z = dialog.zDist.Text
                        Dim xunit As Integer = dialog.xDistUnit.SelectedIndex
                        Dim yunit As Integer = dialog.yDistUnit.SelectedIndex
                        Dim zunit As Integer = dialog.zDistUnit.SelectedIndex
                        l_x = returntofeetindex(l_x, xunit)
                        l_y = returntofeetindex(l_y, yunit)
                        l_z = returntofeetindex(l_z, zunit)
                        l_x = snapToGrid(l_x - (sdx / convertGraphLength), 0)
                        l_y = snapToGrid(l_y - (sdy / convertGraphLength), 1)
                        l_z = snapToGrid(l_z - (sdz / convertGraphLength), 2)
                        lcp_number = dialog.copyNum.Text
                    End If
                    j_x = l_x * convertGraphLength
                    j_y = l_y * convertGraphLength
                    j_z = l_z * convertGraphLength
                    If mvorcp = False Then
                        j_x = j_x / convertGraphLength
                        j_y = j_y / convertGraphLength
                        j_z = j_z / convertGraphLength
                        ' copyTheCable receives X and Z in feet with the count; the source cable
                        ' is then selected and its name chosen in editsubobjInput.
                        copyTheCable(cableObject(Cable_id).cablegraphicobject, j_x, j_z, lcp_number)
                        DesignSurface1.SelectedObject = cableObject(Cable_id).cablegraphicobject
                        editsubobjInput.SelectedItem = cableObject(Cable_id).name
                    End If
                End If
            ' Tile branch: a move edits the X and Z distance boxes and rebuilds the tile, while a
            ' copy builds new tileobject records directly in this handler instead of calling a
            ' copy routine.
            Case 3
                If DesignSurface1.SelectedObject IsNot Nothing Then
                    Dim dialog As New CopyPanelForm
                    dialog.StartPosition = FormStartPosition.WindowsDefaultLocation

                    dialog.yDist.Enabled = False
                    dialog.yDistUnit.Enabled = False

                    If dialog.ShowDialog() = DialogResult.OK Then
                        mvorcp = dialog.mvBttn.Checked
                        mc_x = dialog.xDist.Text
                        mc_y = dialog.yDist.Text
                        mc_z = dialog.zDist.Text
                        Dim xunit As Integer = dialog.xDistUnit.SelectedIndex
                        Dim yunit As Integer = dialog.yDistUnit.SelectedIndex
                        Dim zunit As Integer = dialog.zDistUnit.SelectedIndex
                        mc_x = returntofeetindex(mc_x, xunit)
                        mc_y = returntofeetindex(mc_y, yunit)
                        mc_z = returntofeetindex(mc_z, zunit)
                        mc_x = snapToGrid(mc_x - (sdx / convertGraphLength), 0)
                        mc_y = snapToGrid(mc_y - (sdy / convertGraphLength), 1)
                        mc_z = snapToGrid(mc_z - (sdz / convertGraphLength), 2)
                        mcp_number = dialog.copyNum.Text
                    End If
                    c_x = mc_x * convertGraphLength
                    c_y = mc_y * convertGraphLength
                    c_z = mc_z * convertGraphLength

                    If mvorcp = True Then
                        c_x = c_x / convertGraphLength
                        c_y = c_y / convertGraphLength
                        c_z = c_z / convertGraphLength

                        ' The old position, unit indexes, tile count, alignment and colour, kept for rollback.
                        m_x = tileobject(Tile_id).xdist
                        n_x = tileobject(Tile_id).xunit

                        m_y = tileobject(Tile_id).zdist
                        n_y = tileobject(Tile_id).zunit

                        ' n_num repeats the tile's xunit and picks the X conversion below; k3_num,
                        ' s_x and clolr save the tile's num value, the alignment index and the
                        ' colour for rollback.
                        n_num = tileobject(Tile_id).xunit
                        k3_num = tileobject(Tile_id).num
                        s_x = editTileAlign.SelectedIndex
                        clolr = editTileColor.BackColor
                        Select Case n_num
                            Case 0
                                c_x = 1 * c_x
                            Case 1
                                c_x = 12 * c_x
                            Case 2
                                c_x = (0.3048 * c_x)
                            Case 3
                                c_x = (30.48 * c_x)
                            Case 4
                                c_x = (304.8 * c_x)
                        End Select
                        Select Case tileobject(Tile_id).zunit
                            Case 0
                                c_z = 1 * c_z
                            Case 1
                                c_z = 12 * c_z
                            Case 2
                                c_z = (0.3048 * c_z)
                            Case 3
                                c_z = (30.48 * c_z)
                            Case 4
                                c_z = (304.8 * c_z)
                        End Select

                        ' The offset, now in the tile's units, is added to the X and Z distance
                        ' box values, exactly as in the CRAC move.
                        editTileXDistInput.Text = CDbl(editTileXDistInput.Text) + c_x
                        editTileZDistInput.Text = CDbl(editTileZDistInput.Text) + c_z

                        j_x = returntofeetindex(CDbl(editTileXDistInput.Text), editTileXDistUnit.SelectedIndex) * convertGraphLength + Origin_x
                        k_x = returntofeetindex(CDbl(editTileZDistInput.Text), editTileZDistUnit.SelectedIndex) * convertGraphLength + Origin_y

                        Dim x1 As Double, y1 As Double

                        ' x1 and y1 subtract sdx and sdz scaled down, and the next lines add them
                        ' back after scaling up, so the result equals the plain position: with 20
                        ' feet, factor 10, sdx 5 and origin 50, x1 is 19.5 and j_x is 195 + 50 + 5
                        ' = 250, the same as 20 × 10 + 50.
                        x1 = returntofeetindex(CDbl(editTileXDistInput.Text), editTileXDistUnit.SelectedIndex) - (sdx / convertGraphLength)
                        y1 = returntofeetindex(CDbl(editTileZDistInput.Text), editTileZDistUnit.SelectedIndex) - (sdz / convertGraphLength)
                        j_x = x1 * convertGraphLength + Origin_x + sdx
                        k_x = y1 * convertGraphLength + Origin_y + sdz

                        ' recenttileupdate receives the new drawing position; the rectangle tested
                        ' next is built at that same position.
                        recenttileupdate(j_x, k_x)

                        t = tileobject(Tile_id).tileGraphicobject.Width
                        u = tileobject(Tile_id).tileGraphicobject.Height
                        Dim eroRec As RectangleGraphic
                        eroRec = New GraphicObjects.RectangleGraphic(j_x, k_x, t, u)
                        eroRec.LineWidth = line_width / 5
                        eroRec.LineColor = Color.Black

                        Dim insideTile As GraphicObject

                        insideTile = eroRec

                        ' The test rectangle is one unit narrower and shorter than the tile
                        ' graphic, so the region stops short of the graphic's right and bottom
                        ' edges.
                        Pat.Reset()
                        Pat.AddRectangle(New Rectangle(CInt(insideTile.X), CInt(insideTile.Y), CInt(insideTile.Width - 1), CInt(insideTile.Height - 1)))
                        Dim myRegion As New Region(Pat)

                        ' The tile's index goes in intersect's fifth id argument; unlike the CRAC
                        ' and rack moves, there is no height test for tiles.
                        If intersect(myRegion, -1, -1, -1, -1, Tile_id, -1, -1, -1, copy_intersect) Then
                            MsgBox("The object is now out of the room. Please resize it before changing its orientation", MsgBoxStyle.Information)

                            ' Rollback writes the saved distances, units, alignment, colour and
                            ' num back to the editor and calls recenttileupdate at the old drawing
                            ' position.
                            j_x = returntofeetindex(m_x, n_x) * convertGraphLength + Origin_x
                            k_x = returntofeetindex(m_y, n_y) * convertGraphLength + Origin_y
                            editTileZDistInput.Text = m_y
                            editTileZDistUnit.SelectedIndex = n_y
                            editTileXDistInput.Text = m_x
                            editTileXDistUnit.SelectedIndex = n_x
                            editTileAlign.SelectedIndex = s_x
                            editTileColor.BackColor = clolr
                            editTileNum.Text = k3_num

                            recenttileupdate(j_x, k_x)

                            t = tileobject(Tile_id).tileGraphicobject.Width
                            u = tileobject(Tile_id).tileGraphicobject.Height
                            eroRec = New GraphicObjects.RectangleGraphic(j_x, k_x, t, u)
                            eroRec.LineColor = Color.Black
                            eroRec.LineWidth = line_width / 5
                            editTileUpdate()
                        End If
                        ' editTileUpdate runs after either outcome, so after a rollback it runs
                        ' twice.
                        editTileUpdate()
                    End If
                    ' Copy branch for tiles: each pass of the loop below fills the record at index
                    ' tile_count and then advances the count.
                    If mvorcp = False Then

                        c_x = c_x / convertGraphLength
                        c_y = c_y / convertGraphLength
                        c_z = c_z / convertGraphLength
                        d_num = 2
                        n1_num = 2
                        n_num = tileobject(Tile_id).num

                        If tileobject(Tile_id).align = 0 Then
                            d_num = n_num * d_num
                        Else
                            n1_num = n_num * n1_num
                        End If

                        ' The offsets are converted into the source tile's units here, and
                        ' returntofeetindex with the same unit index turns them back into feet
                        ' when they are added to the position inside the loop.
                        Select Case tileobject(Tile_id).xunit
                            Case 0
                                c_x = 1 * c_x
                                d_num = 1 * d_num
                            Case 1
                                c_x = 12 * c_x
                                d_num = (12 * d_num)
                            Case 2
                                c_x = (0.3048 * c_x)
                                d_num = (0.3048 * d_num)
                            Case 3
                                c_x = (30.48 * c_x)
                                d_num = (30.48 * d_num)
                            Case 4
                                c_x = (304.8 * c_x)
                                d_num = (304.8 * d_num)
                        End Select
                        Select Case tileobject(Tile_id).zunit
                            Case 0
                                c_z = 1 * c_z
                                n1_num = 1 * n1_num
                            Case 1
                                c_z = 12 * c_z
                                n1_num = (12 * n1_num)
                            Case 2
                                c_z = (0.3048 * c_z)
                                n1_num = (0.3048 * n1_num)
                            Case 3
                                c_z = (30.48 * c_z)
                                n1_num = (30.48 * n1_num)
                            Case 4
                                c_z = (304.8 * c_z)
                                n1_num = (304.8 * n1_num)
                        End Select

                        m_x = returntofeetindex(tileobject(Tile_id).xdist, tileobject(Tile_id).xunit)
                        m_y = returntofeetindex(tileobject(Tile_id).zdist, tileobject(Tile_id).zunit)

                        ' n_x and n_y, TILE_SIZE scaled to drawing units, are the width and height
                        ' handed to createTileObject for each copy.
                        n_x = TILE_SIZE * convertGraphLength
                        n_y = TILE_SIZE * convertGraphLength

                        ' creating The copy of the Tile Module

                        For jcp_number = 0 To mcp_number - 1
                            ' The new position is the source tile's distances in feet plus the
                            ' offset in feet; the new slot's xdist and zdist hold these feet
                            ' values until the unit conversion further down.
                            m_x = returntofeetindex(tileobject(Tile_id).xdist, tileobject(Tile_id).xunit)
                            m_y = returntofeetindex(tileobject(Tile_id).zdist, tileobject(Tile_id).zunit)

                            m_x = m_x + returntofeetindex(c_x, tileobject(Tile_id).xunit)
                            m_y = m_y + returntofeetindex(c_z, tileobject(Tile_id).zunit)

                            tileobject(tile_count).xdist = m_x
                            tileobject(tile_count).zdist = m_y
                            ' The position is snapped on grid axes 0 and 2, scaled by
                            ' convertGraphLength and moved by the origin, and sdx and sdz are
                            ' subtracted to give the drawing position of the copy.
                            j_x = snapToGrid(m_x, 0) * convertGraphLength + Origin_x - sdx
                            k_x = snapToGrid(m_y, 2) * convertGraphLength + Origin_y - sdz
                            ' If the name box matches the name of any record below tile_count, it
                            ' is replaced by TileRow_ followed by tile_count + 1; with tile_count
                            ' 4 and a taken name in the box, the copy is named TileRow_5. The
                            ' replacement itself is not checked again.
                            For ll_num = 0 To tile_count - 1
                                If tileName.Text = tileobject(ll_num).name Then
                                    tileName.Text = "TileRow_" + (tile_count + 1).ToString()
                                End If
                            Next ll_num

                            tileobject(tile_count).name = tileName.Text
                            tileobject(tile_count).visibility = tileobject(Tile_id).visibility

                            ' createTileObject receives the drawing position, the TILE_SIZE cell
                            ' size, the name, the source's colour and alignment, the target slot
                            ' and the source's num; the flag is set right after, marking the slot
                            ' as in use.
                            createTileObject(j_x, k_x, n_x, n_y, tileobject(tile_count).name, tileobject(Tile_id).color, tileobject(Tile_id).align, tile_count, tileobject(Tile_id).num)
                            tileobject(tile_count).flag = True

                            tileobject(tile_count).align = tileobject(Tile_id).align
                            tileobject(tile_count).num = tileobject(Tile_id).num
                            tileobject(tile_count).inds = tileobject(Tile_id).inds

                            ' ReDim x(n) makes n + 1 slots, indexes 0 to n, so each per-tile array
                            ' has one slot more than num; the loop below copies indexes 0 to num -
                            ' 1 from the source and leaves the last slot at its default.
                            ReDim tileobject(tile_count).perOpenArea(tileobject(Tile_id).num)
                            ReDim tileobject(tile_count).perOpenAreaUnit(tileobject(Tile_id).num)
                            ReDim tileobject(tile_count).tileMake(tileobject(Tile_id).num)
                            ReDim tileobject(tile_count).tileModel(tileobject(Tile_id).num)
                            ReDim tileobject(tile_count).AdaptiveTileFlag(tileobject(Tile_id).num)
                            ReDim tileobject(tile_count).RackName(tileobject(Tile_id).num)
                            ReDim tileobject(tile_count).SensorHeight(tileobject(Tile_id).num)
                            ReDim tileobject(tile_count).SensorHghUnit(tileobject(Tile_id).num)

                            For lcp_number = 0 To tileobject(tile_count).num - 1
                                tileobject(tile_count).perOpenArea(lcp_number) = tileobject(Tile_id).perOpenArea(lcp_number)
                                tileobject(tile_count).perOpenAreaUnit(lcp_number) = tileobject(Tile_id).perOpenAreaUnit(lcp_number)
                                tileobject(tile_count).tileMake(lcp_number) = tileobject(Tile_id).tileMake(lcp_number)
                                tileobject(tile_count).tileModel(lcp_number) = tileobject(Tile_id).tileModel(lcp_number)
                                tileobject(tile_count).AdaptiveTileFlag(lcp_number) = tileobject(Tile_id).AdaptiveTileFlag(lcp_number)
                                tileobject(tile_count).RackName(lcp_number) = tileobject(Tile_id).RackName(lcp_number)
                                tileobject(tile_count).SensorHeight(lcp_number) = tileobject(Tile_id).SensorHeight(lcp_number)
                                tileobject(tile_count).SensorHghUnit(lcp_number) = tileobject(Tile_id).SensorHghUnit(lcp_number)
                            Next lcp_number

                            tileobject(tile_count).xunit = tileobject(Tile_id).xunit
                            tileobject(tile_count).zunit = tileobject(Tile_id).zunit
                            tileobject(tile_count).color = tileobject(Tile_id).color

                            ' xdist and zdist, held in feet until now, are converted to the copied
                            ' units with the same factor table; 3 feet with xunit 2 is stored as
                            ' 0.9144.
                            Select Case tileobject(tile_count).xunit
                                Case 0
                                    tileobject(tile_count).xdist = 1 * tileobject(tile_count).xdist
                                Case 1
                                    tileobject(tile_count).xdist = 12 * tileobject(tile_count).xdist
                                Case 2
                                    tileobject(tile_count).xdist = 0.3048 * tileobject(tile_count).xdist
                                Case 3
                                    tileobject(tile_count).xdist = 30.48 * tileobject(tile_count).xdist
                                Case 4
                                    tileobject(tile_count).xdist = 304.8 * tileobject(tile_count).xdist
                            End Select
                            Select Case tileobject(tile_count).zunit
                                Case 0
                                    tileobject(tile_count).zdist = 1 * tileobject(tile_count).zdist
                                Case 1
                                    tileobject(tile_count).zdist = 12 * tileobject(tile_count).zdist
                                Case 2
                                    tileobject(tile_count).zdist = 0.3048 * tileobject(tile_count).zdist
                                Case 3
                                    tileobject(tile_count).zdist = 30.48 * tileobject(tile_count).zdist
                                Case 4
                                    tileobject(tile_count).zdist = 304.8 * tileobject(tile_count).zdist
                            End Select

                            ' The test rectangle takes the new graphic's width and height at the
                            ' drawing position used to create it.
                            m_x = tileobject(tile_count).tileGraphicobject.Width
                            m_y = tileobject(tile_count).tileGraphicobject.Height

                            Dim eroRec As RectangleGraphic
                            eroRec = New GraphicObjects.RectangleGraphic(j_x, k_x, m_x, m_y)
                            eroRec.LineWidth = line_width / 5
                            eroRec.LineColor = Color.Black

                            Dim insideTile As GraphicObject

                            insideTile = eroRec

                            Pat.Reset()
                            Pat.AddRectangle(New Rectangle(CInt(insideTile.X), CInt(insideTile.Y), CInt(insideTile.Width), CInt(insideTile.Height)))
                            Dim myRegion As New Region(Pat)

                            ' The new record's index, tile_count, goes in the tile id argument, so
                            ' the copy is tested against the room and the other objects.
                            If intersect(myRegion, -1, -1, -1, -1, tile_count, -1, -1, -1, copy_intersect) Then
                                MsgBox("Newly created object is either out of Room or intersecting with other objects", MsgBoxStyle.Information)
                                ' On a hit, the copy's lineobject2 and lineobject graphics up to
                                ' index Length - 2 and its main graphic are deleted from the
                                ' surface.
                                For pc_number = 0 To tileobject(tile_count).lineobject2.Length - 2

                                    DesignSurface1.DeleteObject(tileobject(tile_count).lineobject2(pc_number))
                                Next
                                DesignSurface1.DeleteObject(tileobject(tile_count).tileGraphicobject)

                                For pc_number = 0 To tileobject(Tile_id).lineobject.Length - 2
                                    DesignSurface1.DeleteObject(tileobject(tile_count).lineobject(pc_number))
                                Next

                                ' The rejected record keeps its slot with its flag cleared, and
                                ' tile_count still advances below, so code walking the tile array
                                ' must check flag, as the selection lookups in this handler do.
                                tileobject(tile_count).flag = False
                            Else
                                editTileUpdate()
                            End If

                            ' tile_count advances on every pass, accepted or not, and the name box
                            ' is primed with TileRow_ plus the new count for the next copy.
                            tile_count = tile_count + 1
                            tileName.Text = "TileRow_" + tile_count.ToString()
                        Next jcp_number
                        ' After all copies, the source tile is selected again and its editor
                        ' refreshed.
                        DesignSurface1.SelectedObject = tileobject(Tile_id).tileGraphicobject
                        j_x = DesignSurface1.SelectedObject.X
                        k_x = DesignSurface1.SelectedObject.Y
                        n_x = DesignSurface1.SelectedObject.Width
                        n_y = DesignSurface1.SelectedObject.Height
                        Dim selectTile As RectangleGraphic
                        selectTile = New GraphicObjects.RectangleGraphic(j_x, k_x, n_x, n_y)
                        selectTile.LineColor = Color.Black
                        selectTile.LineWidth = line_width / 5
                        editTileUpdate()
                    End If
                End If
            ' The grill branch, like the cable branch, only copies; a move choice changes nothing.
            Case 7
                If DesignSurface1.SelectedObject IsNot Nothing Then
                    Dim dialog As New CopyPanelForm
                    dialog.StartPosition = FormStartPosition.WindowsDefaultLocation

                    dialog.yDist.Enabled = False
                    dialog.yDistUnit.Enabled = False

                    If dialog.ShowDialog() = DialogResult.OK Then
                        mvorcp = dialog.mvBttn.Checked
                        k_x = dialog.xDist.Text
                        k_y = dialog.yDist.Text
                        k_z = dialog.zDist.Text
                        Dim xunit As Integer = dialog.xDistUnit.SelectedIndex
                        Dim yunit As Integer = dialog.yDistUnit.SelectedIndex
                        Dim zunit As Integer = dialog.zDistUnit.SelectedIndex
                        k_x = returntofeetindex(k_x, xunit)
                        k_y = returntofeetindex(k_y, yunit)
                        k_z = returntofeetindex(k_z, zunit)
                        k_x = snapToGrid(k_x - (sdx / convertGraphLength), 0)
                        k_y = snapToGrid(k_y - (sdy / convertGraphLength), 1)
                        k_z = snapToGrid(k_z - (sdz / convertGraphLength), 2)
                        cp_number = dialog.copyNum.Text
                    End If
                    j_x = k_x * convertGraphLength
                    j_y = k_y * convertGraphLength
                    j_z = k_z * convertGraphLength
                    ' copyTheGrill receives X and Z in feet and cp_number as the count, and the
                    ' source grill is then selected and refreshed.
                    If mvorcp = False Then
                        j_x = j_x / convertGraphLength
                        j_y = j_y / convertGraphLength
                        j_z = j_z / convertGraphLength

                        copyTheGrill(grilobject(Gril_id).grilGraphicobject, j_x, j_z, cp_number)
                        DesignSurface1.SelectedObject = grilobject(Gril_id).grilGraphicobject
                        editGrilUpdate()

                    End If
                End If
            ' Baffle branch: editmcp is set to True here and stays set until the reset at the end
            ' of the handler. The dialog's Y entry is left enabled, so a vertical offset is used.
            Case 5
                If DesignSurface1.SelectedObject IsNot Nothing Then
                    editmcp = True
                    Dim dialog As New CopyPanelForm
                    dialog.StartPosition = FormStartPosition.WindowsDefaultLocation
                    If dialog.ShowDialog() = DialogResult.OK Then
                        mvorcp = dialog.mvBttn.Checked
                        c_x = dialog.xDist.Text
                        c_y = dialog.yDist.Text
                        c_z = dialog.zDist.Text
                        ' Units here are read as the unit list's SelectedItem text and converted
                        ' with returnToFeet, instead of by index as in the CRAC, rack, tile and
                        ' grill branches.
                        Dim xunit As String = CStr(dialog.xDistUnit.SelectedItem)
                        Dim yunit As String = CStr(dialog.yDistUnit.SelectedItem)
                        Dim zunit As String = CStr(dialog.zDistUnit.SelectedItem)
                        c_x = returnToFeet(c_x, xunit)
                        c_y = returnToFeet(c_y, yunit)
                        c_z = returnToFeet(c_z, zunit)
                        c_x = snapToGrid(c_x - (sdx / convertGraphLength), 0)
                        c_y = snapToGrid(c_y - (sdy / convertGraphLength), 1)
                        c_z = snapToGrid(c_z - (sdz / convertGraphLength), 2)
                        copynumber = dialog.copyNum.Text
                        del_x = c_x
                        del_y = c_y
                        del_z = c_z
                    End If
                    mc_x = c_x * convertGraphLength
                    mc_z = c_z * convertGraphLength
                    mc_y = c_y * convertGraphLength
                    If mvorcp = False Then

                        mc_x = mc_x / convertGraphLength
                        mc_y = mc_y / convertGraphLength
                        mc_z = mc_z / convertGraphLength

                        ' copyTheBaffle receives the offsets in the order X, Z, Y, followed by the
                        ' count.
                        copyTheBaffle(arlBaffleObject(Baffle_id).baffleGraphicObject, mc_x, mc_z, mc_y, copynumber)

                        DesignSurface1.SelectedObject = arlBaffleObject(Baffle_id).baffleGraphicObject

                    End If
                    ' Move branch: the offset is added to both the start and end boxes, the baffle
                    ' is rebuilt and tested, and the saved values are put back if the test fails.
                    If mvorcp = True Then

                        ' Ex, Ez and Ey go into c_x, c_y and c_z in that order, so c_y holds Ez
                        ' and c_z holds Ey; the rollback below writes them back with the same
                        ' pairing.
                        c_x = arlBaffleObject(Baffle_id).Ex
                        c_y = arlBaffleObject(Baffle_id).Ez
                        c_z = arlBaffleObject(Baffle_id).Ey

                        m_x = arlBaffleObject(Baffle_id).Sx
                        m_y = arlBaffleObject(Baffle_id).Sy
                        m_z = arlBaffleObject(Baffle_id).Sz

                        ' The matching unit indexes are saved in the same crossed order, n_y from
                        ' EzUnit and n_z from EyUnit, alongside the start units in s_x, s_y and
                        ' s_z.
                        n_x = CInt(arlBaffleObject(Baffle_id).ExUnit)
                        n_y = CInt(arlBaffleObject(Baffle_id).EzUnit)
                        n_z = CInt(arlBaffleObject(Baffle_id).EyUnit)

                        s_x = arlBaffleObject(Baffle_id).SxUnit
                        s_y = arlBaffleObject(Baffle_id).SyUnit
                        s_z = arlBaffleObject(Baffle_id).SzUnit

                        Dim O1x As Double, O1y As Double, O2x As Double
                        ' O1x and O2x are the start and end Y in feet, read from the fields before
                        ' the offset is added below; O2x is read again after it. O1y is the room height in feet.
                        O1x = returntofeetindex(CDbl(editbafflestartY.Text), editbafflestartYUnit.SelectedIndex)
                        O2x = returntofeetindex(CDbl(editbaffleEndY.Text), editbaffleEndYUnit.SelectedIndex)

                        O1y = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)

                        ' The offsets go back to feet and are then converted with the start units
                        ' SxUnit, SyUnit and SzUnit; the same converted values are added to the
                        ' end boxes as well.
                        mc_x = mc_x / convertGraphLength
                        mc_y = mc_y / convertGraphLength
                        mc_z = mc_z / convertGraphLength

                        Select Case CInt(arlBaffleObject(Baffle_id).SxUnit)
                            Case 0
                                mc_x = 1 * mc_x
                                Exit Select
                            Case 1
                                mc_x = 12 * mc_x
                                Exit Select
                            Case 2
                                mc_x = (0.3048 * mc_x)
                                Exit Select
                            Case 3
                                mc_x = (30.48 * mc_x)
                                Exit Select
                            Case 4
                                mc_x = (304.8 * mc_x)
                                Exit Select
                        End Select
                        Select Case CInt(arlBaffleObject(Baffle_id).SyUnit)
                            Case 0
                                mc_y = 1 * mc_y
                                Exit Select
                            Case 1
                                mc_y = 12 * mc_y
                                Exit Select
                            Case 2
                                mc_y = (0.3048 * mc_y)
                                Exit Select
                            Case 3
                                mc_y = (30.48 * mc_y)
                                Exit Select
                            Case 4
                                mc_y = (304.8 * mc_y)
                                Exit Select
                        End Select
                        Select Case CInt(arlBaffleObject(Baffle_id).SzUnit)
                            Case 0
                                mc_z = 1 * mc_z
                                Exit Select
                            Case 1
                                mc_z = 12 * mc_z
                                Exit Select
                            Case 2
                                mc_z = (0.3048 * mc_z)
                                Exit Select
                            Case 3
                                mc_z = (30.48 * mc_z)
                                Exit Select
                            Case 4
                                mc_z = (304.8 * mc_z)
                                Exit Select
                        End Select

                        ' Adding the same offset to the start and end values shifts the baffle
                        ' without changing its extent.
                        editbafflestartX.Text = CDbl(editbafflestartX.Text) + mc_x
                        editbafflestartY.Text = CDbl(editbafflestartY.Text) + mc_y
                        editbafflestartZ.Text = CDbl(editbafflestartZ.Text) + mc_z
                        editbaffleEndX.Text = CDbl(editbaffleEndX.Text) + mc_x
                        editbaffleEndY.Text = CDbl(editbaffleEndY.Text) + mc_y
                        editbaffleEndZ.Text = CDbl(editbaffleEndZ.Text) + mc_z
                        ' O2x is read again after the shift, so the height test below uses the new
                        ' value from the end Y box.
                        O2x = returntofeetindex(CDbl(editbaffleEndY.Text), editbaffleEndYUnit.SelectedIndex)

                        ' j_x and k_x are the start X and Z box values scaled by
                        ' convertGraphLength and moved by the origin; they are the position passed
                        ' to recentBaffleUpdate.
                        j_x = CDbl(editbafflestartX.Text) * convertGraphLength + Origin_x
                        k_x = CDbl(editbafflestartZ.Text) * convertGraphLength + Origin_y

                        recentBaffleUpdate(j_x, k_x)

                        Dim insideBaff As GraphicObject

                        insideBaff = arlBaffleObject(Baffle_id).baffleGraphicObject

                        Pat.Reset()
                        Dim Mx As Double, Mz As Double
                        ' Mx and Mz are the spans along X and Z in drawing units, each end value
                        ' minus the start value after returntofeetindex with its unit.
                        Mx = (returntofeetindex(CDbl(arlBaffleObject(Baffle_id).Ex), arlBaffleObject(Baffle_id).ExUnit) - returntofeetindex(CDbl(arlBaffleObject(Baffle_id).Sx), arlBaffleObject(Baffle_id).SxUnit)) * convertGraphLength
                        Mz = (returntofeetindex(CDbl(arlBaffleObject(Baffle_id).Ez), arlBaffleObject(Baffle_id).EzUnit) - returntofeetindex(CDbl(arlBaffleObject(Baffle_id).Sz), arlBaffleObject(Baffle_id).SzUnit)) * convertGraphLength
                        ' A zero span becomes 3 units, so a baffle with no extent along one axis
                        ' still gets a test region with area instead of an empty one.
                        If (Mx = 0.0) Then
                            Mx = 3
                        End If
                        If (Mz = 0.0) Then
                            Mz = 3
                        End If
                        Pat.AddRectangle(New Rectangle(CInt(insideBaff.X), CInt(insideBaff.Y), CInt(Mx), CInt(Mz)))
                        Dim myRegion As New Region(Pat)
                        ' The baffle index goes in intersect's third id argument. The height test
                        ' fails when the end Y value exceeds the room height: a room of 10 and an
                        ' end Y of 10.5 give 1 - 10/10.5, about 0.048, above 0.0001.
                        If intersect(myRegion, -1, -1, Baffle_id, -1, -1, -1, -1, -1, copy_intersect) Or 1 - (O1y / O2x) > 0.0001 Then
                            MsgBox("The object is now out of the room. Please resize it before changing its orientation", MsgBoxStyle.Information)
                            ' Because c_y holds Ez and c_z holds Ey, the end Z box gets c_y and
                            ' the end Y box gets c_z, each receiving the value it had before the
                            ' move.
                            editbaffleEndY.Text = c_z
                            editbaffleEndX.Text = c_x
                            editbaffleEndZ.Text = c_y
                            editbafflestartX.Text = m_x
                            editbafflestartY.Text = m_y
                            editbafflestartZ.Text = m_z

                            ' The unit lists are restored with the same crossed pairing, the end Y
                            ' list from n_z and the end Z list from n_y.
                            editbaffleEndYUnit.SelectedIndex = n_z
                            editbaffleEndXUnit.SelectedIndex = n_x
                            editbaffleEndZUnit.SelectedIndex = n_y
                            editbafflestartXUnit.SelectedIndex = s_x
                            editbafflestartYUnit.SelectedIndex = s_y
                            editbafflestartZUnit.SelectedIndex = s_z

                            j_x = CDbl(editbafflestartX.Text) * convertGraphLength + Origin_x
                            k_x = CDbl(editbafflestartZ.Text) * convertGraphLength + Origin_y
                            recentBaffleUpdate(j_x, k_x)

                            editBaffleupdate()
                        Else
                            ' On success recentBaffleUpdate is called a second time at the same
                            ' position before the editor is refreshed.
                            recentBaffleUpdate(j_x, k_x)

                            editBaffleupdate()
                        End If
                    End If
                End If
            ' Block branch: like the baffle branch it sets editmcp, keeps the Y entry enabled and
            ' reads units by their text, but only a copy is carried out.
            Case 4
                If DesignSurface1.SelectedObject IsNot Nothing Then
                    editmcp = True
                    Dim dialog As New CopyPanelForm
                    dialog.StartPosition = FormStartPosition.WindowsDefaultLocation
                    If dialog.ShowDialog() = DialogResult.OK Then
                        mvorcp = dialog.mvBttn.Checked
                        l_x = dialog.xDist.Text
                        l_y = dialog.yDist.Text
                        l_z = dialog.zDist.Text
                        Dim xunit As String = CStr(dialog.xDistUnit.SelectedItem)
                        Dim yunit As String = CStr(dialog.yDistUnit.SelectedItem)
                        Dim zunit As String = CStr(dialog.zDistUnit.SelectedItem)
                        l_x = returnToFeet(l_x, xunit)
                        l_y = returnToFeet(l_y, yunit)
                        l_z = returnToFeet(l_z, zunit)
                        l_x = snapToGrid(l_x - (sdx / convertGraphLength), 0)
                        l_y = snapToGrid(l_y - (sdy / convertGraphLength), 1)
                        l_z = snapToGrid(l_z - (sdz / convertGraphLength), 2)
                        ' The copy count text goes through CInt explicitly, so a value with a
                        ' fraction is rounded to the nearest whole number, with .5 going to the
                        ' even one.
                        kcp_number = CInt(dialog.copyNum.Text)
                        del_x = l_x
                        del_y = l_y
                        del_z = l_z
                    End If
                    ' inp_x and inp_z stay in feet, while inp_y is multiplied by
                    ' convertGraphLength before all three reach copyTheBlock.
                    inp_x = l_x
                    inp_z = l_z
                    inp_y = l_y * convertGraphLength

                    ' With the move option picked, nothing changes; the copy call is followed by
                    ' selecting the source block and refreshing its editor.
                    If mvorcp = False Then
                        copyTheBlock(blockObject(Block_id).blockgraphicobject, inp_x, inp_z, inp_y, kcp_number)
                        DesignSurface1.SelectedObject = blockObject(Block_id).blockgraphicobject
                        editblockupdate()
                    End If
                End If
        End Select
        ' editmcp, set by the baffle and block branches, is cleared here for every branch that
        ' reaches the end of the handler.
        editmcp = False
    End Sub

End Class
