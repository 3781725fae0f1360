' Holds the room-editor event handlers and the Run Model command for the main window: list and
' unit selectors reload the selected object's fields and apply edits through updateBttn_Click, and
' some reject rack type choices that don't fit the rack make. runModel_Click counts the live
' objects and checks the model. It settles the mesh level through a dialog and saves the model. It
' then writes one export per parallel variant plus the base model through airpakMod_Click, and
' fills SimUserModule paths before showing the start-simulation dialog. The fields are shared
' state between these handlers: object counts, unit memory arrays, mesh choice and the variant
' index read during export.
Imports System.IO

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Model path without its 4-character extension plus an underscore, e.g. "C:\dc\Room A.dat"
    ''' gives "C:\dc\Room A_"; it is set before every airpakMod_Click call in runModel_Click.
    ''' </summary>
    Public airPakName As String
    ''' <summary>
    ''' Mesh level chosen for the run: 0 coarse, 1 medium, 2 fine, matching the three mesh menu
    ''' items.
    ''' </summary>
    Dim sim_mesh_id As Integer
    ''' <summary>
    ''' Per-type counts of objects whose flag is True, rebuilt on each run before the
    ''' minimum-content checks; count_room is always 1.
    ''' </summary>
    Dim count_room As Integer
    Dim count_crac As Integer
    Dim count_rack As Integer
    Dim count_tile As Integer
    Dim count_block As Integer
    Dim count_baffle As Integer
    Dim count_cable As Integer
    Dim count_gril As Integer
    ''' <summary>
    ''' Read right after finalCheckforIntersection; the run goes ahead only when it is False.
    ''' </summary>
    Private fail_intersection As Boolean
    ''' <summary>
    ''' Set and cleared together by menuIntersect_Click.
    ''' </summary>
    Private create_intersect, copy_intersect, move_intersect As Boolean
    ''' <summary>
    ''' Slot 6 remembers the unit index last shown for the baffle open-area value, so a unit change
    ''' knows which way to convert.
    ''' </summary>
    Private bftemp() As Integer
    ''' <summary>
    ''' Slots 16 to 19 hold the irregular-block vertex X, Y, Z and height units recorded when a
    ''' vertex is picked.
    ''' </summary>
    Private BlockU() As Integer
    ''' <summary>
    ''' Variant index seen by airpakMod_Click: 1-based while exporting each parallel variant, 0 for
    ''' the base model.
    ''' </summary>
    Private ParaSimCount As Integer

    Friend WithEvents coarseMesh As System.Windows.Forms.MenuItem
    Friend WithEvents medMesh As System.Windows.Forms.MenuItem
    Friend WithEvents fineMesh As System.Windows.Forms.MenuItem
    Friend WithEvents editRackVED As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Reloads the tile's position, unit and number fields from tileobject(Tile_id), then applies
    ''' the edit according to the dis_mode1/dis_mode2 state.
    ''' </summary>
    Private Sub editTileAlign_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles editTileAlign.SelectedIndexChanged
        If ((Not DesignSurface1.SelectedObject Is Nothing)) Then
            editTileXDistInput.Text = tileobject(Tile_id).xdist
            editTileZDistInput.Text = tileobject(Tile_id).zdist
            editTileXDistUnit.SelectedIndex = tileobject(Tile_id).xunit
            editTileZDistUnit.SelectedIndex = tileobject(Tile_id).zunit
            editTileNum.Text = tileobject(Tile_id).num
            ' Both modes at 0 means edits are applied directly; a nonzero dis_mode2 asks before
            ' applying.
            If (ModeModule.dis_mode1 = 0) Then
                If (ModeModule.dis_mode2 = 0) Then
                    updating_obj()
                Else
                    ' On OK the edit is applied and the model is saved under a new name with the
                    ' selection cleared during Save As. The room is then reselected. If the file
                    ' name did not change, dis_mode1 stays 1 and the check below applies the edit
                    ' a second time.
                    Dim i As Integer = MsgBox("The model is modified, do you want to save the new model?", MsgBoxStyle.OkCancel, "CoolSim")
                    If i = MsgBoxResult.Ok Then
                        updating_obj()
                        ModeModule.dis_mode2 = 2
                        ModeModule.dis_mode1 = 1
                        Dim str As String = fname
                        DesignSurface1.SelectedObject = Nothing
                        saveAsMenu_Click(sender, e)

                        DesignSurface1.SelectedObject = roomGraphicobject
                        editPanel.Visible = False
                        Dim str1 As String = fname
                        ' A changed path means a new model, so both modes go back to 0 and the
                        ' stored simulation name and location are cleared.
                        If (str <> str1) Then
                            ModeModule.dis_mode2 = 0
                            ModeModule.dis_mode1 = 0
                            SimUserModule.SimName = ""
                            SimUserModule.SimLoc = ""
                        End If
                    Else
                        ' On Cancel the edit is dropped: the room becomes the selection again, the
                        ' room tabs are shown, and dis_mode2 is set to 1.
                        DesignSurface1.SelectedObject = roomGraphicobject
                        editTileTabControl.Visible = False
                        editRoomTabControl.Visible = True
                        editroomupdate()
                        ModeModule.dis_mode2 = 1
                        Exit Sub
                    End If
                End If
            End If
            If (ModeModule.dis_mode1 = 1) Then
                updating_obj()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reloads the rack position fields, removes both helper rack outlines from the surface, and
    ''' reapplies the rack.
    ''' </summary>
    Private Sub editRackAirflow_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles editRackAirflow.SelectedIndexChanged
        If ((Not DesignSurface1.SelectedObject Is Nothing)) Then
            editRackXDistInput.Text = rackObject(Rack_id).xPos
            editRackZDistInput.Text = rackObject(Rack_id).zPos
            editRackXDistUnit.SelectedIndex = rackObject(Rack_id).xunit
            editRackZDistUnit.SelectedIndex = rackObject(Rack_id).zunit
            If ((Not dummyrack1 Is Nothing)) Then
                DesignSurface1.DeleteObject(dummyrack1)
                dummyrack1 = Nothing
            End If
            If ((Not dummyrack2 Is Nothing)) Then
                DesignSurface1.DeleteObject(dummyrack2)
                dummyrack2 = Nothing
            End If
            updateBttn_Click(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Rejects a rack type that doesn't fit the current make or VED setting by putting back the
    ''' stored rackObject(Rack_id).type and leaving. Setting SelectedIndex to a different value
    ''' raises this event again, so the restored type runs through the same checks.
    ''' </summary>
    Private Sub editRacktype_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles editRacktype.SelectedIndexChanged
        If ((Not DesignSurface1.SelectedObject Is Nothing)) Then
            If ((Not dummyrack1 Is Nothing)) Then
                DesignSurface1.DeleteObject(dummyrack1)
                dummyrack1 = Nothing
            End If
            If ((Not dummyrack2 Is Nothing)) Then
                DesignSurface1.DeleteObject(dummyrack2)
                dummyrack2 = Nothing
            End If
            ' With make index 0 and VED off, type index 1 is refused.
            If (editRackMake.SelectedIndex = 0) Then
                If (Not editRackVED.Checked) Then
                    If (editRacktype.SelectedIndex = 1) Then
                        editRacktype.SelectedIndex = rackObject(Rack_id).type
                        Exit Sub
                    End If
                End If
            End If
            ' With VED on, only type index 1 is allowed; 0 and 2 are put back.
            If (editRackVED.Checked) Then
                If (editRacktype.SelectedIndex = 0 Or editRacktype.SelectedIndex = 2) Then
                    editRacktype.SelectedIndex = rackObject(Rack_id).type
                    Exit Sub
                End If
            End If
            updateBttn_Click(sender, e)
        End If
    End Sub

    Private Sub edittileOpenAreaUnit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles editTileOpenAreaUnit.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Converts the shown open-area value when its unit changes, using bftemp(6) as the previous
    ''' unit. Going from unit 0 to unit 1 multiplies by 0.01, so 45 becomes 0.45. Going back
    ''' multiplies by 100, and choosing the same unit multiplies by 1.
    ''' </summary>
    Private Sub editBafflePerOpenAreaUnit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Select Case editBafflePerOpenAreaUnit.SelectedIndex
            Case 0
                If ((Not DesignSurface1.SelectedObject Is Nothing)) Then
                    If (bftemp(6) = 0) Then
                        editBafflePerOpenAreaInput.Text = (1.0 * editBafflePerOpenAreaInput.Text)
                    Else
                        editBafflePerOpenAreaInput.Text = (100.0 * editBafflePerOpenAreaInput.Text)
                    End If
                    ' Recorded only when an object is selected, so the next change converts from
                    ' this unit.
                    bftemp(6) = 0
                End If
            Case 1
                If ((Not DesignSurface1.SelectedObject Is Nothing)) Then
                    If (bftemp(6) = 0) Then
                        editBafflePerOpenAreaInput.Text = (0.01 * editBafflePerOpenAreaInput.Text)
                    Else
                        editBafflePerOpenAreaInput.Text = (1.0 * editBafflePerOpenAreaInput.Text)
                    End If
                    bftemp(6) = 1
                End If
        End Select

        ' The result is rounded to 3 decimals even with nothing selected; a non-numeric text makes
        ' CDbl throw.
        editBafflePerOpenAreaInput.Text = Math.Round(CDbl(editBafflePerOpenAreaInput.Text), 3)

        If ((Not DesignSurface1.SelectedObject Is Nothing)) Then
            updateBttn_Click(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Counts the live objects, checks the model, picks the mesh, saves, exports the base model and
    ''' any parallel variants, and opens the start-simulation dialog. If validation fails or the
    ''' mesh dialog is not confirmed, it leaves before anything is written.
    ''' </summary>
    Private Sub runModel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles runModel.Click
        count_room = 1
        count_gril = 0
        count_crac = 0
        count_rack = 0
        count_tile = 0
        count_block = 0
        count_baffle = 0
        count_cable = 0
        Dim i, j As Integer
        ' Only objects with flag True count, so deleted entries still in the arrays are skipped.
        For i = 0 To gril_count - 1
            If (grilobject(i).flag = True) Then
                count_gril = count_gril + 1
            End If
        Next
        For i = 0 To crack_count - 1
            If (crackObject(i).flag = True) Then
                count_crac = count_crac + 1
            End If
        Next
        For i = 0 To rack_count - 1
            If (rackObject(i).flag = True) Then
                count_rack = count_rack + 1
            End If
        Next
        For i = 0 To tile_count - 1
            If (tileobject(i).flag = True) Then
                count_tile = count_tile + 1
            End If
        Next
        For i = 0 To block_count - 1
            If (blockObject(i).flag = True) Then
                count_block = count_block + 1
            End If
        Next
        For i = 0 To arlBaffleObject.Count - 1
            If (arlBaffleObject.Item(i).flag) Then
                count_baffle = count_baffle + 1
            End If
        Next
        For i = 0 To cable_count - 1
            If (cableObject(i).flag = True) Then
                count_cable = count_cable + 1
            End If
        Next
        ' A result of 1 from CheckforNoObject fails every branch below regardless of the counts.
        j = CheckforNoObject()
        ' Requirements depend on the floor type and the return plenum. A raised floor needs a
        ' CRAC, a rack and a tile, plus a grille when Retplenum is set. Without a raised floor, at
        ' least one CRAC and one rack are required.
        If (raisedFloor.Checked = True) Then
            If (objRoom.Retplenum = False) Then
                If (count_crac < 1 Or count_tile < 1 Or count_rack < 1 Or j = 1) Then
                    MsgBox("The Data Center should contain at least one CRAC, one Rack and one Tile unit.", MsgBoxStyle.Information, "CoolSim")
                    Exit Sub
                End If
            Else
                If (count_crac < 1 Or count_tile < 1 Or count_rack < 1 Or count_gril < 1 Or j = 1) Then
                    MsgBox("The Data Center should contain at least one CRAC, one Rack, one Tile and one Grill unit.", MsgBoxStyle.Information, "CoolSim")
                    Exit Sub
                End If
            End If
        Else
            If (objRoom.Retplenum = False) Then
                If (count_crac < 1 Or count_rack < 1 Or j = 1) Then
                    MsgBox("The Data Center should contain at least one CRAC,and one Rack ", MsgBoxStyle.Information, "CoolSim")
                    Exit Sub
                End If

            Else
                If (count_crac < 1 Or count_rack < 1 Or j = 1) Then
                    MsgBox("The Data Center should contain at least one CRAC,Rack and one Grill ", MsgBoxStyle.Information, "CoolSim")
                    Exit Sub
                End If
            End If
        End If
        ' Rack checks run in order and the first failure stops the run; finalCehck returning True
        ' also stops it.
        If checkTheRack() = False Then Exit Sub
        If checkTheRackCFM() = False Then Exit Sub
        If checkTheRackCableflow() = False Then Exit Sub
        If (finalCehck() = True) Then
            Exit Sub
        End If
        run1 = True

        Dim sim_mesh_id1 As Integer

        run1 = True
        ' Intersection testing must come before saving, since only fail_intersection = False leads
        ' on.
        finalCheckforIntersection()
        If fail_intersection = False Then

            Dim area As Double = objRoom.RoomLength * objRoom.RoomWidth
            If checktheValidity() = False Then Exit Sub
            checkforshortage()
            ' If more than one mesh item is checked, the last test wins, so fine beats medium
            ' beats coarse.
            If coarseMesh.Checked = True Then
                sim_mesh_id1 = 0
                sim_mesh_id = 0
            End If
            If medMesh.Checked = True Then
                sim_mesh_id1 = 1
                sim_mesh_id = 1
            End If
            If fineMesh.Checked = True Then
                sim_mesh_id1 = 2
                sim_mesh_id = 2
            End If
            Dim simForm As New SimAnalysisForm
            ' The current level is handed to SimAnalysisForm through SimMeshTypeModule. On OK, the
            ' value it leaves there decides which menu item ends up checked; Cancel ends the run.
            SimMeshTypeModule.sim_mesh_type = sim_mesh_id
            If (simForm.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                Select Case SimMeshTypeModule.sim_mesh_type
                    Case 0
                        coarseMesh.Checked = True
                        medMesh.Checked = False
                        fineMesh.Checked = False
                        sim_mesh_id1 = 0
                        sim_mesh_id = 0
                    Case 1
                        coarseMesh.Checked = False
                        medMesh.Checked = True
                        fineMesh.Checked = False
                        sim_mesh_id1 = 1
                        sim_mesh_id = 1
                    Case 2
                        coarseMesh.Checked = False
                        medMesh.Checked = False
                        fineMesh.Checked = True
                        sim_mesh_id1 = 2
                        sim_mesh_id = 2
                End Select
            Else
                Exit Sub
            End If
            ' The checked item is cleared before its own click handler is called, so that handler
            ' sees it unchecked.
            If coarseMesh.Checked = True Then
                coarseMesh.Checked = False
                coarseMesh_Click(sender, e)
            End If
            If medMesh.Checked = True Then
                medMesh.Checked = False
                medMesh_Click(sender, e)
            End If
            If fineMesh.Checked = True Then
                fineMesh.Checked = False
                fineMesh_Click(sender, e)
            End If

            ' A model that already has a file is saved in place; otherwise the Else branch asks
            ' for a name first.
            If (fname <> "") Then
                saveMenu_Click(sender, e)
                ' Looks for a folder beside the model named like the model without its extension,
                ' e.g. "C:\dc\Room A" for "C:\dc\Room A.dat". If it holds a main_image-1 result
                ' file, the user is asked to Save As. Cancel only leaves this loop, and the run
                ' continues with the current name.
                Dim a() As String = Directory.GetDirectories(Directory.GetParent(fname).ToString)
                For Each s As String In a
                    If (s = fname.Remove((fname.Length - 4), 4)) Then
                        Dim dirname, newdirname As String
                        Dim intcount As Integer
                        dirname = fname.Remove((fname.Length - 4), 4)
                        intcount = 0
                        newdirname = vbCrLf
                        If (File.Exists(dirname & "\main_image-1.cvf") Or File.Exists(dirname & "\main_image-1.jpeg")) Then
                            Dim m As String = "The solution for this case is allready existing" & newdirname & newdirname
                            m = m & "Please save the model with a different name"
                            If (MessageBox.Show(m, "CoolSim", Windows.Forms.MessageBoxButtons.OKCancel) = Windows.Forms.DialogResult.OK) Then
                                Call saveAsMenu_Click(sender, e)
                            Else
                                Exit For
                            End If
                        End If
                    End If
                Next

                airPakName = fname.Remove((fname.Length - 4), 4) & "_"


                Dim k As Integer
                Dim temppc As Integer
                ' With parallel simulation on, one export is written per entry. With 3 entries,
                ' airpakMod_Click runs with ParaSimCount 1, 2 and 3, and then again below with 0
                ' for the base model.
                If (ParaSimFlag = 1) Then
                    If (Not ArrAllParaSim Is Nothing) Then
                        For k = 0 To ArrAllParaSim.Count - 1
                            ParaSimCount = k + 1
                            airpakMod_Click(sender, e)

                        Next
                        ParaSimCount = 0
                    End If
                End If

                ' The base export always runs with ParaSimCount 0; the previous value is put back
                ' afterwards.
                temppc = ParaSimCount
                ParaSimCount = 0
                airpakMod_Click(sender, e)
                ParaSimCount = temppc
                ' Puts the mesh check marks back to the level chosen in the dialog, since the
                ' click handlers above run while the items are unchecked.
                Select Case sim_mesh_id1
                    Case 0
                        medMesh.Checked = False
                        fineMesh.Checked = False
                        coarseMesh.Checked = True
                    Case 1
                        medMesh.Checked = True
                        fineMesh.Checked = False
                        coarseMesh.Checked = False
                    Case 2
                        medMesh.Checked = False
                        fineMesh.Checked = True
                        coarseMesh.Checked = False
                End Select
                Dim f11 As New StartSimulationForm
                f11.SimLoc.Text = Directory.GetParent(fname).ToString
                SimUserModule.SimLoc = Directory.GetParent(fname).ToString
                ' The dialog gets the variant count, the parallel flag and, below, whether any
                ' rack has RackBuilderFlag 1.
                f11.ParaSimCount = ArrAllParaSim.Count
                f11.ParaSimFlag = ParaSimFlag

                Dim RbtFlag As Integer = 0
                Dim a1 As Integer
                ' Stops at the first rack with RackBuilderFlag 1.
                For a1 = 0 To rack_count
                    If (rackObject(a1).RackBuilderFlag = 1) Then
                        RbtFlag = 1
                        Exit For
                    End If
                Next
                f11.RBTFlag = RbtFlag
                Dim userName As String = Environment.UserName
                Dim machineName As String = Environment.MachineName
                ' When the Windows user and machine names equal these literals, the credential
                ' boxes are pre-filled with fixed text; LoginFlag below may overwrite them.
                If (userName = "devuser" And machineName = "DEVPC") Then
                    f11.userName.Text = "<USER_NAME>"
                    f11.userPasswd.Text = "<PASSWORD>"
                End If
                ' Simulation name is the file name without folder or extension, with spaces made
                ' underscores: "C:\dc\Room A.dat" gives "Room_A". Both / and \ count as separators
                ' here.
                Dim fname1 As String = fname
                fname1 = fname1.Remove(fname1.Length - 4, 4)
                Dim fname2 As Integer = fname1.LastIndexOfAny("\/".ToCharArray())
                fname1 = fname1.Remove(0, fname2 + 1)
                Dim str1 As String = fname1
                Dim s2 As String
                Dim fname0 As String
                Dim astr As String

                str1 = str1.Replace(" ", "_")
                SimUserModule.SimName = str1
                astr = SimUserModule.SimName
                ' Run folder is the model's folder plus the simulation name, e.g. "C:\dc\Room_A".
                s2 = Directory.GetParent(fname).ToString & "\" & astr
                fname0 = System.IO.Directory.GetCurrentDirectory()
                Dim s1, s3, temp_def As String
                s1 = fname0

                ' The settings folder is built under the directory returned by findDir, and
                ' createDir is called on that directory first.
                temp_def = findDir()
                createDir(temp_def)
                s1 = temp_def & "\CoolSim_Files\CoolSim_Def"
                s3 = temp_def & "\CoolSim_Files\CoolSim_Set"
                Dim tpstr As String
                ' tpstr is the bare file name without extension and keeps its spaces, unlike
                ' SimName.
                tpstr = fname
                tpstr = tpstr.Remove(tpstr.Length - 4, 4)

                Dim tmpInt As Integer = tpstr.LastIndexOf("\")
                tpstr = tpstr.Remove(0, tmpInt + 1)
                SimUserModule.astr = astr
                SimUserModule.tpstr = tpstr
                SimUserModule.simRunFolder = s2
                SimUserModule.coolSimSetFolder = s3
                ' These three paths are the model path without extension plus _model, _py or
                ' _problem; they are removed again if the dialog is cancelled.
                SimUserModule.fname1 = fname.Remove(fname.Length - 4, 4) & "_model"
                SimUserModule.fname2 = fname.Remove(fname.Length - 4, 4) & "_py"
                SimUserModule.fname3 = fname.Remove(fname.Length - 4, 4) & "_problem"
                f11.SimName.Text = SimUserModule.SimName

                f11.SimName.ReadOnly = True

                ' LoginFlag 0 shows the stored credentials locked; any other value shows empty,
                ' editable boxes.
                If (SimUserModule.LoginFlag = 0) Then
                    f11.userName.Text = SimUserModule.userName
                    f11.userPasswd.Text = SimUserModule.userPasswd
                    f11.userName.ReadOnly = True
                    f11.userPasswd.ReadOnly = True
                Else
                    f11.userName.Text = ""
                    f11.userPasswd.Text = ""
                    f11.userName.ReadOnly = False
                    f11.userPasswd.ReadOnly = False
                End If
                ' On Cancel the model is written by save2file and the three generated files are
                ' deleted if present, so no half-prepared run is left.
                If (f11.ShowDialog = Windows.Forms.DialogResult.Cancel) Then
                    save2file()
                    If File.Exists(SimUserModule.fname1) Then File.Delete(SimUserModule.fname1)
                    If File.Exists(SimUserModule.fname2) Then File.Delete(SimUserModule.fname2)
                    If File.Exists(SimUserModule.fname3) Then File.Delete(SimUserModule.fname3)

                End If
            Else
                ' No file yet: the user must pick a name through Save As, and the run ends if none
                ' is given.
                run2 = False

                saveAsMenu_Click(sender, e)


                If (fname <> "") Then
                    airPakName = fname.Remove((fname.Length - 4), 4) & "_"
                    Dim j1 As Integer
                    ' Same variant-then-base export order as the saved-model branch; ParaSimCount
                    ' is not set back to 0 after this loop, so temppc restores the last variant
                    ' index.
                    If (ParaSimFlag = 1) Then
                        If (Not ArrAllParaSim Is Nothing) Then
                            For j1 = 0 To ArrAllParaSim.Count - 1
                                ParaSimCount = j1 + 1
                                airpakMod_Click(sender, e)
                            Next
                        End If
                    End If
                    Dim temppc As Integer
                    temppc = ParaSimCount
                    ParaSimCount = 0
                    airpakMod_Click(sender, e)
                    ParaSimCount = temppc
                    Select Case sim_mesh_id1
                        Case 0
                            medMesh.Checked = False
                            fineMesh.Checked = False
                            coarseMesh.Checked = True
                        Case 1
                            medMesh.Checked = True
                            fineMesh.Checked = False
                            coarseMesh.Checked = False
                        Case 2
                            medMesh.Checked = False
                            fineMesh.Checked = True
                            coarseMesh.Checked = False
                    End Select
                    Dim f11 As New StartSimulationForm
                    ' Same rack-builder scan and dialog setup as above.
                    f11.ParaSimCount = ArrAllParaSim.Count
                    f11.ParaSimFlag = ParaSimFlag
                    Dim RbtFlag As Integer = 0
                    Dim a1 As Integer
                    For a1 = 0 To rack_count
                        If (rackObject(a1).RackBuilderFlag = 1) Then
                            RbtFlag = 1
                            Exit For
                        End If
                    Next
                    f11.RBTFlag = RbtFlag
                    f11.SimLoc.Text = Directory.GetParent(fname).ToString
                    SimUserModule.SimLoc = Directory.GetParent(fname).ToString
                    Dim fname1 As String = fname
                    fname1 = fname1.Remove(fname1.Length - 4, 4)
                    ' Only \ is treated as a separator here, unlike the branch above.
                    Dim fname2 As Integer = fname1.LastIndexOf("\")
                    fname1 = fname1.Remove(0, fname2 + 1)
                    Dim str1 As String = fname1
                    Dim s2 As String
                    Dim fname0 As String
                    Dim astr As String

                    str1 = str1.Replace(" ", "_")
                    ' As in the branch above, spaces become underscores, so "Room A.dat" gives
                    ' "Room_A".
                    SimUserModule.SimName = str1
                    astr = SimUserModule.SimName

                    Dim userName As String = Environment.UserName
                    Dim machineName As String = Environment.MachineName
                    If (userName = "devuser" And machineName = "DEVPC") Then
                        f11.userName.Text = "<USER_NAME>"
                        f11.userPasswd.Text = "<PASSWORD>"
                    End If
                    s2 = Directory.GetParent(fname).ToString & "\" & astr
                    fname0 = System.IO.Directory.GetCurrentDirectory()
                    Dim s1, s3, temp_def As String
                    s1 = fname0
                    temp_def = findDir()
                    createDir(temp_def)
                    s1 = temp_def & "\CoolSim_Files\CoolSim_Def"
                    s3 = temp_def & "\CoolSim_Files\CoolSim_Set"

                    Dim tpstr As String
                    tpstr = fname
                    tpstr = tpstr.Remove(tpstr.Length - 4, 4)
                    Dim tmpInt As Integer = tpstr.LastIndexOf("\")
                    tpstr = tpstr.Remove(0, tmpInt + 1)
                    SimUserModule.astr = astr
                    SimUserModule.tpstr = tpstr
                    SimUserModule.simRunFolder = s2
                    SimUserModule.coolSimSetFolder = s3
                    SimUserModule.fname1 = fname.Remove(fname.Length - 4, 4) & "_model"
                    SimUserModule.fname2 = fname.Remove(fname.Length - 4, 4) & "_py"
                    SimUserModule.fname3 = fname.Remove(fname.Length - 4, 4) & "_problem"
                    ' The fields are made writable and filled. The name is locked again, and the
                    ' credentials are locked only when LoginFlag is 0.
                    f11.userName.ReadOnly = False
                    f11.userPasswd.ReadOnly = False
                    f11.SimName.ReadOnly = False

                    f11.userName.Text = SimUserModule.userName
                    f11.userPasswd.Text = SimUserModule.userPasswd
                    f11.SimName.Text = SimUserModule.SimName

                    f11.userName.ReadOnly = (SimUserModule.LoginFlag = 0)
                    f11.userPasswd.ReadOnly = (SimUserModule.LoginFlag = 0)
                    f11.SimName.ReadOnly = True
                    ' Cancel saves the model and removes the three generated files, as in the
                    ' other branch.
                    If (f11.ShowDialog = Windows.Forms.DialogResult.Cancel) Then
                        save2file()

                        If File.Exists(SimUserModule.fname1) Then File.Delete(SimUserModule.fname1)
                        If File.Exists(SimUserModule.fname2) Then File.Delete(SimUserModule.fname2)
                        If File.Exists(SimUserModule.fname3) Then File.Delete(SimUserModule.fname3)

                    End If
                Else
                    Exit Sub

                End If
            End If

        End If


    End Sub
    ''' <summary>
    ''' Loads the picked vertex's coordinates and units from blockObject(Block_id). It then replaces
    ''' the marker circle with one drawn at the matching point of the selected shape. This relies on
    ''' pts having the same order as the vertex list.
    ''' </summary>
    Private Sub irregList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles irregList.SelectedIndexChanged
        If ((Not DesignSurface1.SelectedObject Is Nothing)) Then
            editBlockIrregXUnit.SelectedIndex = blockObject(Block_id).poly.irreg.vert(irregList.SelectedIndex).xunit
            editBlockIrregYUnit.SelectedIndex = blockObject(Block_id).poly.irreg.vert(irregList.SelectedIndex).yunit
            editBlockIrregZUnit.SelectedIndex = blockObject(Block_id).poly.irreg.vert(irregList.SelectedIndex).zunit
            editBlockIrregX.Text = blockObject(Block_id).poly.irreg.vert(irregList.SelectedIndex).x
            editBlockIrregY.Text = blockObject(Block_id).poly.irreg.vert(irregList.SelectedIndex).y
            editBlockIrregZ.Text = blockObject(Block_id).poly.irreg.vert(irregList.SelectedIndex).z


            If ((Not dummyblock Is Nothing)) Then
                DesignSurface1.DeleteObject(dummyblock)
                dummyblock = Nothing
            End If
            dummyblock = Me.drawCircle(DesignSurface1.SelectedObject.pts(irregList.SelectedIndex).X, DesignSurface1.SelectedObject.pts(irregList.SelectedIndex).Y)
            DesignSurface1.drawingObjects.Add(dummyblock)
            ' Records the units now shown for the vertex fields, including the height unit.
            BlockU(16) = editBlockIrregXUnit.SelectedIndex
            BlockU(17) = editBlockIrregYUnit.SelectedIndex
            BlockU(18) = editBlockIrregZUnit.SelectedIndex
            BlockU(19) = editBlockIrregHghUnit.SelectedIndex
            ' Repaints so the new marker appears.
            DesignSurface1.Invalidate()
        End If
    End Sub
    ''' <summary>
    ''' Acts on Enter. The list index is saved and set back after the update so the same
    ''' vertex stays selected.
    ''' </summary>
    Private Sub editblockirregx_Keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editBlockIrregX.KeyDown
        If (e.KeyValue = Keys.Enter) Then

            If ((Not DesignSurface1.SelectedObject Is Nothing)) Then
                Dim save_index As Integer = irregList.SelectedIndex
                updateBttn_Click(sender, e)
                irregList.SelectedIndex = save_index
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same Enter handling as the X box, for the Y coordinate.
    ''' </summary>
    Private Sub editblockirregy_Keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editBlockIrregY.KeyDown
        If (e.KeyValue = Keys.Enter) Then

            If ((Not DesignSurface1.SelectedObject Is Nothing)) Then
                Dim save_index As Integer = irregList.SelectedIndex
                updateBttn_Click(sender, e)
                irregList.SelectedIndex = save_index
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same Enter handling as the X box, for the Z coordinate.
    ''' </summary>
    Private Sub editblockirregz_Keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editBlockIrregZ.KeyDown
        If (e.KeyValue = Keys.Enter) Then

            If ((Not DesignSurface1.SelectedObject Is Nothing)) Then
                Dim save_index As Integer = irregList.SelectedIndex
                updateBttn_Click(sender, e)
                irregList.SelectedIndex = save_index
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same Enter handling as the X box, for the vertex height.
    ''' </summary>
    Private Sub editblockirreghgh_Keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles editBlockIrregHgh.KeyDown
        If (e.KeyValue = Keys.Enter) Then


            If ((Not DesignSurface1.SelectedObject Is Nothing)) Then
                Dim save_index As Integer = irregList.SelectedIndex
                updateBttn_Click(sender, e)
                irregList.SelectedIndex = save_index
            End If
        End If

    End Sub
    ''' <summary>
    ''' Applies edits only when something is selected; with no selection the click does nothing.
    ''' </summary>
    Private Sub editupdatebttn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles editupdatebttn.Click

        If ((Not DesignSurface1.SelectedObject Is Nothing)) Then
            updateBttn_Click(sender, e)
        Else
        End If

    End Sub
    ''' <summary>
    ''' Forwards to editDeleteBttn_Click only when something is selected.
    ''' </summary>
    Private Sub deleteBttn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles deleteBttn.Click

        If ((Not DesignSurface1.SelectedObject Is Nothing)) Then

            editDeleteBttn_Click(sender, e)
        Else
        End If
    End Sub
    ''' <summary>
    ''' Toggles the create, copy and move intersection flags together. Turning them on also checks
    ''' the current model for intersections at once.
    ''' </summary>
    Private Sub menuIntersect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuIntersect.Click
        If (menuIntersect.Checked) Then
            create_intersect = False
            copy_intersect = False
            move_intersect = False
            menuIntersect.Checked = False
        Else
            create_intersect = True
            copy_intersect = True
            move_intersect = True
            menuIntersect.Checked = True
            finalCheckforIntersection()
        End If
    End Sub
End Class
