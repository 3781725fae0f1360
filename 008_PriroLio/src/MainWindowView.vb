' Switches the main window from the editing view to the simulation result view. Results are read
' from the model's folder under SimLoc. If the flux journal "rack-flux.jou" is missing there, the
' handler first logs in to the remote service through FluentRsfInterface and finds this model's
' finished project. It downloads the report and journal files and then deletes that project
' remotely. Once the flux journal is present locally, the handler resets every show/hide flag and
' radio button and redraws the room on DesignSurface2. It then runs the read*Data routines and
' rebuilds the postObj list so it offers only the object types this room contains. Every failure
' path clears plot_mode, and most also clear pan, so the window stays in edit mode.
Imports System.IO
Imports Welvoro.RSFLib
Imports Welvoro.CoolSim
Imports Welvoro.Comm
Imports Welvoro.Comm.Graphics
Imports Welvoro.Comm.GUI

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

#Region "Declarations"
#End Region

    Private Sub PlotMode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlotMode.Click
        ' A parametric study takes priority: with at least one entry in ArrAllParaSim and
        ' ParaSimFlag equal to 1, the view opens on the last complete trial and none of the
        ' single-simulation download logic below runs.
        If ArrAllParaSim.Count > 0 And ParaSimFlag = 1 Then
            cmbParaSimForCV.Items.Clear()
            Dim selectedTrialID As Integer = ReturnLastCompleteTrialID()
            DisplayCoolViewForParametric(selectedTrialID)
        Else
            ' The result view is only built when dis_mode1 is 0. Otherwise only the dis_mode2 = 2
            ' case at the end shows a message.
            If ModeModule.dis_mode1 = 0 Then
                Dim p As New System.Diagnostics.ProcessStartInfo
                Dim dlg_report As New System.Windows.Forms.OpenFileDialog()
                Dim rackrow_file, reportfile, simnamereport As String, ind_sim, i_line As Integer, winfo() As System.Diagnostics.ProcessStartInfo
                Dim sim_flag As Integer
                ' The cable airflow range is reset to zero before every plot, so values from an
                ' earlier result cannot carry over.
                mincfm_cable = 0.0
                maxcfm_cable = 0.0
                ' dis_mode2 values 0 and 1 both enter here, so clicking again while the result
                ' view is already shown (dis_mode2 = 1, set further down) rebuilds it from the
                ' files.
                If ModeModule.dis_mode2 = 0 Or ModeModule.dis_mode2 = 1 Then
                    pan = True
                    labelCrac.Visible = False
                    ' The result surface is emptied first so objects from a previous plot are not
                    ' drawn twice when roomUpdate_new repopulates it.
                    DesignSurface2.DeleteAllObjects()

                    plot_mode = True
                    dlg_report.AddExtension = True
                    ' Set flag to check that the file exists.
                    dlg_report.CheckPathExists = True
                    dlg_report.Filter = "Report File(data_center_report.html)|data_center_report.html"
                    dlg_report.DefaultExt = "html"
                    ' This folder path is reused after the download block to test for the flux
                    ' journal, which decides whether the result view is built at all.
                    simnamereport = SimLoc & "\" & SimName
                    If Directory.Exists(simnamereport) And SimName <> "" Then
                        dlg_report.InitialDirectory = simnamereport
                        Dim di As System.IO.DirectoryInfo, filename As String
                        ' A local "rack-flux.jou" counts as a finished, already downloaded result,
                        ' so the whole remote branch is skipped and control falls through to the
                        ' display code.
                        If File.Exists(simnamereport + "\rack-flux.jou") Then 'check whether the simulation have been completed or not

                        Else
                            ' Credentials are only asked for when both are empty. Each connection
                            ' failure below clears them again, so the next click prompts once
                            ' more.
                            If userName = "" And userPasswd = "" Then
                                Dim Userinfo As New RSFUserInfoForm
                                If Userinfo.ShowDialog() = Windows.Forms.DialogResult.OK Then
                                    userName = Userinfo.userName.Text
                                    userPasswd = Userinfo.userPasswd.Text
                                Else
                                    Return
                                End If
                            End If

                            Dim theSimProgressForm As New SimProgressForm

                            Dim listProjects As New ArrayList
                            ' The service address can be overridden through the RSFLib_URL
                            ' environment variable. The built-in address is used only when that
                            ' variable is missing or empty.
                            Dim puri As String = Interaction.Environ("RSFLib_URL")
                            If String.IsNullOrEmpty(puri) Then
                                puri = "https://rsolve.fluent.com/fluent/services/MsgApi"
                            End If
                            Dim rsf_remote As New FluentRsfInterface
                            Dim item As New ListViewItem

                            Dim checkProjectExists As Boolean = True
                            theSimProgressForm.Text = "CoolSim"
                            theSimProgressForm.Label1.Text = "        Connecting to Remote Simulation Facility"
                            Me.Refresh()
                            theSimProgressForm.Show()
                            theSimProgressForm.BringToFront()
                            theSimProgressForm.Refresh()
                            ' Login returns a session ID on success. The sentinel strings
                            ' "connectionerror" and "loginerror", or Nothing, mark the three
                            ' failure cases handled next, each with its own message.
                            Dim theSessionID As String = rsf_remote.Login(userName, userPasswd, puri)
                            If theSessionID = "connectionerror" Then
                                MsgBox("Connection to RSF is not established. Please check your Internet connection and try again.", MsgBoxStyle.Information, "CoolSim Error")
                                theSimProgressForm.Close()
                                userName = ""
                                userPasswd = ""
                                Return
                            ElseIf theSessionID = "loginerror" Then
                                MsgBox("Connection to RSF is not established. Please check your RSF username and password and try again.", MsgBoxStyle.Information, "CoolSim Error")
                                theSimProgressForm.Close()
                                userName = ""
                                userPasswd = ""
                                Return
                            ElseIf theSessionID Is Nothing Then
                                MsgBox("Error while connecting to RSF.", MsgBoxStyle.Information, "CoolSim Error")
                                theSimProgressForm.Close()
                                userName = ""
                                userPasswd = ""
                                Return
                            End If
                            Try
                                listProjects = rsf_remote.GetProjectList(theSessionID, checkProjectExists)
                                ' Each row is a comma-separated string that begins with the
                                ' project name, so sorting orders the rows by name.
                                listProjects.Sort()

                                theSimProgressForm.Close()
                            Catch ex As Exception
                                ' Any exception while listing projects ends the click. Credentials
                                ' are cleared only when LoginFlag is 1, so stored credentials
                                ' otherwise survive a network failure.
                                theSimProgressForm.Close()
                                Dim l_msg, l_CRLF As String
                                l_CRLF = vbCrLf
                                l_msg = "Connection to RSF is not established. Please check the following and try again:" & l_CRLF
                                l_msg = l_msg & "1. Your Internet Connection" & l_CRLF
                                l_msg = l_msg & "2. Your Internet Proxy Settings" & l_CRLF
                                l_msg = l_msg & "3. Your RSF Username and Password" & l_CRLF
                                MsgBox(l_msg, MsgBoxStyle.Information, "CoolSim")
                                If LoginFlag = 1 Then
                                    userName = ""
                                    userPasswd = ""
                                End If
                                plot_mode = False
                                Exit Sub
                            End Try
                            ' The connection progress form was closed above, so a fresh, unshown
                            ' instance is kept for the download phase.
                            theSimProgressForm = New SimProgressForm
                            Dim numSims As Integer = 0
                            Dim TrialIDList() As Integer
                            ' A Nothing list ends the handler at the Else below without any
                            ' message.
                            If Not (listProjects Is Nothing) Then ' use no of rows to know number of projects on RSF
                                Dim filterString As New System.Text.RegularExpressions.Regex(",")
                                Dim fields() As String
                                Dim l_index, l_row As Integer
                                ' TrialIDList is sized for every row but filled only with rows
                                ' whose second field is 1. numSims counts those rows, and ind_sim
                                ' holds the index of the row just added.
                                ReDim TrialIDList(listProjects.Count - 1)
                                For l_row = 0 To listProjects.Count - 1
                                    'check project name of computation complete projects on RSF
                                    fields = filterString.Split(listProjects(l_row))
                                    If CDbl(fields(1)) = 1 Then
                                        TrialIDList(numSims) = fields(2)
                                        ind_sim = numSims
                                        numSims += 1
                                        ' The loop does not stop after a match, so every row is
                                        ' still scanned and counted. A matching row whose status
                                        ' is not "Completed" ends the whole handler with a
                                        ' message.
                                        If SimName = fields(0) Then
                                            Dim sim_name As String
                                            If fields(3) = "Completed" Then
                                                Dim simnumber As String
                                                Dim coolsimResultDirectory As String
                                                sim_name = SimName
                                                coolsimResultDirectory = SimLoc & "\" & sim_name & "\"
                                                ' Downloads happen only into an existing local
                                                ' folder for this model. If the folder is absent,
                                                ' the row is passed over silently.
                                                If Directory.Exists(coolsimResultDirectory) Then
                                                    theSimProgressForm = New SimProgressForm
                                                    theSimProgressForm.Text = "CoolSim"
                                                    theSimProgressForm.Label1.Text = "        File download is in progress"
                                                    theSimProgressForm.Show()
                                                    theSimProgressForm.BringToFront()
                                                    Me.Refresh()
                                                    theSimProgressForm.Refresh()
                                                    Dim reportfileList As New SortedList
                                                    ' RetrieveFileResult starts at -1 and becomes 0 only
                                                    ' on the "Completed" path. It is set back to -1 if
                                                    ' the flux journal does not arrive, and this value
                                                    ' decides the remote delete below.
                                                    Dim RetrieveFileResult As Object = -1
                                                    If fields(3) = "Completed" Then
                                                        RetrieveFileResult = 0
                                                        reportfileList.Add("Main File ", "list_of_files.txt")
                                                        ' A new session ID is requested before each remote
                                                        ' call in this block (retrieve, retrieve, delete)
                                                        ' instead of reusing the one from the project
                                                        ' listing.
                                                        theSessionID = rsf_remote.Login(userName, userPasswd, puri)
                                                        ' The first retrieval fetches only
                                                        ' "list_of_files.txt", which names the report files
                                                        ' the remote run produced for this trial.
                                                        Dim RetrieveResult As Boolean = rsf_remote.RetrieveFiles(theSessionID, coolsimResultDirectory, sim_name, reportfileList, TrialIDList(ind_sim))
                                                        If RetrieveResult = True And File.Exists(coolsimResultDirectory & "list_of_files.txt") Then
                                                            Dim reader As New StreamReader(coolsimResultDirectory & "list_of_files.txt")
                                                            ' The first line of the file holds the number of
                                                            ' report lines that follow. For example, "2"
                                                            ' followed by two names yields the keys "Report File
                                                            ' 1" and "Report File 2". A count of 0 adds none.
                                                            Dim count_of_report As Integer = CInt(reader.ReadLine())
                                                            ' Clearing drops the "Main File " entry so the list
                                                            ' file is not fetched again. If the first retrieval
                                                            ' failed, that entry stays and is requested again in
                                                            ' the second call.
                                                            reportfileList.Clear()
                                                            For i_line = 0 To count_of_report - 1
                                                                reportfileList.Add("Report File " & (i_line + 1), reader.ReadLine())
                                                            Next i_line
                                                            reader.Close()
                                                        End If

                                                    End If
                                                    ' SortedList keys must be unique and Add throws on a
                                                    ' duplicate key. Each journal, image and flux file
                                                    ' therefore has its own key, and the report keys
                                                    ' above are numbered to stay distinct.
                                                    reportfileList.Add("CRAC FILE", "pp-crac-temperature.jou")
                                                    reportfileList.Add("Rack FILE", "pp-rackrow.jou")
                                                    reportfileList.Add("Tile FILE", "pp-tilerow.jou")
                                                    reportfileList.Add("XDV1 FILE", "pp-xdvrow.jou")
                                                    reportfileList.Add("XDO1 FILE", "pp-xdorow.jou")
                                                    reportfileList.Add("XDV2 FILE", "xdv-flux.jou")
                                                    reportfileList.Add("XDO2 FILE", "xdo-flux.jou")
                                                    reportfileList.Add("DIFF1 FILE", "pp-diffrow.jou")
                                                    reportfileList.Add("CABLE_CUT0 FILE", "pp-cutout_in_open.jou")
                                                    reportfileList.Add("CABLE_CUT1 FILE", "pp-cutout_in_open2.jou")
                                                    reportfileList.Add("CABLE_CUT2 FILE", "pp-rack_cutout.jou")
                                                    reportfileList.Add("IMAGE FILE1", "temp_at_mid_plane_x_in_room.cvf")
                                                    reportfileList.Add("IMAGE FILE2", "temp_at_mid_plane_z_in_room.cvf")
                                                    reportfileList.Add("IMAGE FILE3", "temp_at_one_quat_plane_x_in_room.cvf")
                                                    reportfileList.Add("IMAGE FILE4", "temp_at_one_quat_plane_z_in_room.cvf")
                                                    reportfileList.Add("IMAGE FILE5", "temp_at_three_quat_plane_x_in_room.cvf")
                                                    reportfileList.Add("IMAGE FILE6", "temp_at_three_quat_plane_z_in_room.cvf")
                                                    ' The grill journal is requested only for rooms with
                                                    ' a return plenum, which matches readGrillData being
                                                    ' called under the same condition further down.
                                                    If objRoom.Retplenum Then
                                                        reportfileList.Add("Grill FILE", "pp-grill-data.jou")
                                                    End If
                                                    ' When ducts exist, a second CRAC temperature
                                                    ' journal is added under its own key.
                                                    If ArrAllDuctInfo.Count > 0 Then
                                                        If reportfileList.Contains("pp-crac-temperature1.jou") = False Then
                                                            reportfileList.Add("CRAC FILE1", "pp-crac-temperature1.jou")
                                                        End If
                                                    End If
                                                    reportfileList.Add("Flux FILE", "rack-flux.jou")

                                                    theSessionID = rsf_remote.Login(userName, userPasswd, puri)
                                                    ' The second retrieval fetches every file in
                                                    ' reportfileList for the same trial ID into the
                                                    ' model's result folder.
                                                    Dim success As Boolean = rsf_remote.RetrieveFiles(theSessionID, coolsimResultDirectory, sim_name, reportfileList, TrialIDList(ind_sim))
                                                    ' A failed retrieval is reported as an unfinished
                                                    ' computation and ends the handler, leaving the
                                                    ' remote project in place.
                                                    If Not success Then

                                                        Cursor = Cursors.Default
                                                        theSimProgressForm.Close()
                                                        theSimProgressForm = New SimProgressForm
                                                        MsgBox("Computation has not yet completed.", MsgBoxStyle.OkOnly)
                                                        plot_mode = False
                                                        Exit Sub
                                                    Else
                                                        theSimProgressForm.Close()
                                                        theSimProgressForm = New SimProgressForm
                                                        ' Even after a successful retrieval, the view is
                                                        ' built only if the flux journal landed locally.
                                                        ' Without it the user is told the computation is
                                                        ' unfinished and the remote delete is skipped.
                                                        If File.Exists(coolsimResultDirectory + "\rack-flux.jou") Then

                                                        Else
                                                            MsgBox("Computation has not yet completed.", MsgBoxStyle.OkOnly)
                                                            pan = False
                                                            plot_mode = False
                                                            RetrieveFileResult = -1
                                                        End If
                                                    End If
                                                    ' RetrieveFileResult stays 0 only when the flux
                                                    ' file arrived locally, so the remote project is
                                                    ' deleted by SimName only then. A failed retrieve
                                                    ' has already left the method, which keeps the
                                                    ' project on the service.
                                                    If RetrieveFileResult = 0 Then 'delete the project only when report file retrieve is complete
                                                        theSessionID = rsf_remote.Login(userName, userPasswd, puri)
                                                        Dim deletestatus As Boolean = rsf_remote.DeleteProject(theSessionID, SimName)
                                                    End If
                                                End If
                                            Else
                                                ' This branch is reached when the name matches but
                                                ' the row's status is anything other than
                                                ' "Completed". The remote project is left untouched.
                                                Cursor = Cursors.Default
                                                theSimProgressForm.Close()
                                                theSimProgressForm = New SimProgressForm
                                                MsgBox("Simulation has not yet completed.", MsgBoxStyle.Information, "CoolSim")
                                                plot_mode = False
                                                Exit Sub

                                            End If

                                        End If
                                    End If
                                Next l_row
                            Else
                                Exit Sub
                            End If
                        End If
                    Else
                        ' The local model folder does not exist or SimName is empty, so no
                        ' simulation has been set up for this model.
                        MsgBox("You have not run the CFD Simulation for this model. Click on Run to start the Simulation.")
                        pan = False
                        plot_mode = False
                        Exit Sub
                    End If
                Else
                    ' dis_mode2 is neither 0 nor 1 here, and the result view is refused with the
                    ' same message.
                    MsgBox("You have not run the CFD Simulation for this model. Click on Run to start the Simulation.")
                    pan = False
                    plot_mode = False
                    Exit Sub
                End If
                ' This check is the single gate into the result view: it is true either because
                ' the file was already local or because the download above brought it in. When
                ' false, the handler exits silently.
                If File.Exists(simnamereport + "\rack-flux.jou") Then

                    ' Every object category is made visible again, so a new plot never inherits
                    ' hidden categories from an earlier one. The radio buttons below are set to
                    ' agree with these flags.
                    show1CRAC = 1
                    show1Rack = 1
                    show1Tile = 1
                    show1Baffle = 1
                    show1Block = 1
                    show1Cable = 1
                    Show1Grill = 1
                    show1Plenum = 1
                    show1Room = 1
                    show1XDV = 1
                    show1XDO = 1
                    show1DIFF = 1
                    show1Duct = 1

                    onCRAC.Checked = True
                    offCRAC.Checked = False
                    showRack.Checked = True
                    hideRack.Checked = False
                    showTile.Checked = True
                    hideTile.Checked = False
                    showBlock.Checked = True
                    hideBlock.Checked = False
                    showCable.Checked = True
                    hideCable.Checked = False
                    showBaffle.Checked = True
                    hideBaffle.Checked = False
                    showGrill.Checked = True
                    hideGrill.Checked = False
                    showRoom.Checked = True
                    hideRoom.Checked = False
                    showPlenum.Checked = True
                    hidePlenum.Checked = False
                    showRow1.Checked = True
                    hideRow1.Checked = False
                    showColumn1.Checked = True
                    hideColumn1.Checked = False

                    SetWindowResolutionForCoolView()
                    ' The room is redrawn with all show flags at 1, matching the defaults just
                    ' set.
                    roomUpdate_new(-1, show1CRAC, show1Rack, show1Tile, show1Baffle, show1Block, show1Cable, Show1Grill, show1XDV, show1XDO, show1DIFF, show1Duct)

                    DesignSurface1.Pan = True
                    editPanel.Visible = False
                    DesignSurface1.SelectedObject = Nothing
                    postPanel.Visible = True
                    ' The editing surface is hidden and the result surface shown. The parametric
                    ' trial selector is hidden because this is a single-simulation view.
                    DesignSurface1.Visible = False
                    DesignSurface2.Visible = True
                    lblParaSim.Visible = False
                    cmbParaSimForCV.Visible = False
                    ' Setting dis_mode2 to 1 marks the result view as active. Because mode 1 is
                    ' accepted at the top of the handler, a later click rebuilds it.
                    ModeModule.dis_mode2 = 1
                    ' The read*Data routines fill in per-object results from the downloaded
                    ' journals. Those that depend on room features run only when the matching
                    ' feature exists.
                    readCracData()
                    btnDuct.Enabled = False
                    readRackData()
                    ' Vent tiles exist only with a raised floor. The "VENT TILES" entry is added
                    ' or removed so postObj lists only categories this room has, and the Contains
                    ' checks stop duplicate entries on repeated clicks.
                    If objRoom.RaisedFloor = True Then
                        readTileData()
                        If postObj.Items.Contains("VENT TILES") = False Then
                            postObj.Items.Add("VENT TILES")
                        End If
                    Else
                        If postObj.Items.Contains("VENT TILES") = True Then
                            postObj.Items.Remove("VENT TILES")
                        End If
                    End If
                    ' "DUCT" is offered only for rooms without a raised floor, the opposite
                    ' condition from vent tiles.
                    If objRoom.RaisedFloor = False Then
                        If postObj.Items.Contains("DUCT") = False Then
                            postObj.Items.Add("DUCT")
                        End If
                    Else
                        If postObj.Items.Contains("DUCT") = True Then
                            postObj.Items.Remove("DUCT")
                        End If
                    End If
                    ' "GRILL" follows the return plenum setting, the same condition that added the
                    ' grill journal to the download list.
                    If objRoom.Retplenum = True Then
                        readGrillData()
                        If postObj.Items.Contains("GRILL") = False Then
                            postObj.Items.Add("GRILL")
                        End If
                    Else
                        If postObj.Items.Contains("GRILL") = True Then
                            postObj.Items.Remove("GRILL")
                        End If
                    End If
                    ' With a raised floor, "CABLE CUTOUT" is added as soon as one flagged cable is
                    ' found. The Contains check keeps it to a single entry.
                    If objRoom.RaisedFloor = True Then
                        Dim cableID1 As Integer
                        ' readcable_cutoutData is called once for each flagged cable.
                        For cableID1 = 0 To cable_count - 1
                            If cableObject(cableID1).flag = True Then
                                If postObj.Items.Contains("CABLE CUTOUT") = False Then
                                    postObj.Items.Add("CABLE CUTOUT")
                                End If
                                readcable_cutoutData()
                            End If
                        Next
                    Else
                        If postObj.Items.Contains("CABLE CUTOUT") = True Then
                            postObj.Items.Remove("CABLE CUTOUT")
                        End If
                    End If

                    ' Each flagged supplementary cooler is counted by its make: XDV, XDO, or any
                    ' other make as DIFF. Each non-zero count then triggers its data reader and
                    ' its postObj entry.
                    If supcoolOn = True Then
                        Dim cageID As Integer
                        ' The loop runs from 0 to SupCool_count inclusive and adds to xdv_count,
                        ' xdo_count and diff_count as they stand before it.
                        For cageID = 0 To SupCool_count
                            If SupCoolobject(cageID).flag = True Then
                                If SupCoolobject(cageID).make = SupCoolList.XDV Then
                                    xdv_count = xdv_count + 1
                                Else
                                    If SupCoolobject(cageID).make = SupCoolList.XDO Then
                                        xdo_count = xdo_count + 1
                                    Else
                                        diff_count = diff_count + 1
                                    End If
                                End If
                            End If
                        Next
                        If xdv_count > 0 Then
                            readXDVData()
                            If postObj.Items.Contains("XDV") = False Then
                                postObj.Items.Add("XDV")
                            End If
                        Else
                            If postObj.Items.Contains("XDV") = True Then
                                postObj.Items.Remove("XDV")
                            End If
                        End If
                        If xdo_count > 0 Then
                            readxdoData()
                            If postObj.Items.Contains("XDO") = False Then
                                postObj.Items.Add("XDO")
                            End If

                        Else
                            If postObj.Items.Contains("XDO") = True Then
                                postObj.Items.Remove("XDO")
                            End If
                        End If
                        If diff_count > 0 Then
                            readdiffData()
                            If postObj.Items.Contains("DIFF") = False Then
                                postObj.Items.Add("DIFF")
                            End If

                        Else
                            If postObj.Items.Contains("DIFF") = True Then
                                postObj.Items.Remove("DIFF")
                            End If
                        End If
                    End If

                    ' The first remaining category is selected, so postObj must hold at least one
                    ' item here.
                    postObj.SelectedIndex = 0

                Else
                    Exit Sub
                End If
            Else
                ' dis_mode2 = 2 with a non-zero dis_mode1 gets the "not run" message. Any other
                ' mode leaves the click without effect.
                If ModeModule.dis_mode2 = 2 Then
                    MsgBox("You have not run the CFD Simulation for this model. Click on Run to start the Simulation.")
                    pan = False
                Else

                End If

            End If
        End If

    End Sub

End Class
