' Handles the show-report button of the main window. It picks one of three sources: a parametric
' run dialog, a report already stored on disk, or a download from the Remote Simulation Facility
' (RSF). Parametric studies pass the chosen run to CreateParaFolders and showReportForParametric.
' Otherwise it looks in SimLoc\SimName for main image files and, if found, opens
' data_center_report.html with iexplore. If not, it logs in, finds the completed remote project
' matching SimName, downloads a file index, then the files it names plus a fixed set, opens the
' report and deletes the remote project. IsWithinFolder keeps only index names that are empty or
' resolve inside the target folder.
Imports System
Imports System.Collections
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Data.SqlClient
Imports System.Math
Imports System.IO
Imports System.Text
Imports Microsoft.Win32
Imports System.Runtime.InteropServices

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As System.Windows.Forms.Label

#Region "CFD and SRL Variable Declaration"
#End Region

    ''' <summary>
    ''' Three checks run in order. Parametric mode comes first and always exits after its dialog.
    ''' Then dis_mode1 = 0 selects single-simulation reports. Otherwise dis_mode2 chooses between a
    ''' message and re-enabling the window's minimize and maximize boxes.
    ''' </summary>
    Private Sub showReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles showReport.Click

        ' Parametric reports are offered only when the flag is 1 and at least one parametric run
        ' is recorded; otherwise control falls through to the single-simulation path.
        If ParaSimFlag = 1 And ArrAllParaSim.Count > 0 Then
            Dim paraSimForm As New DownloadRPTForm
            paraSimForm.Main = Me
            ' The all-runs option is preselected, so pressing OK without changes requests every
            ' run.
            paraSimForm.rbtAll.Checked = True

            If paraSimForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dim rType As Integer = 0
                Dim rRunNo As Integer = 0

                ' rType 9 requests all runs and leaves rRunNo at 0. rType 1 requests one run,
                ' numbered as the 1-based combo index, so the third entry (index 2) gives run 3.
                ' With no selection rRunNo stays 0.
                If paraSimForm.rbtAll.Checked Then
                    rType = 9
                Else
                    rType = 1
                    If paraSimForm.cmbRun.SelectedIndex <> -1 Then
                        rRunNo = paraSimForm.cmbRun.SelectedIndex + 1
                    End If
                End If

                ' The parametric folders are prepared before showReportForParametric receives the
                ' type and run number.
                CreateParaFolders()
                showReportForParametric(rType, rRunNo)


            End If

            ' Leaving here whether or not OK was pressed keeps a parametric session out of the
            ' single-simulation logic below.
            Exit Sub
        End If

        ' Only dis_mode1 = 0 enables report viewing; any other value goes to the final Else, which
        ' looks only at dis_mode2.
        If ModeModule.dis_mode1 = 0 Then

            ' proc is reused for every browser launch below; only its FileName and Arguments are
            ' set before Process.Start.
            Dim proc As ProcessStartInfo = New ProcessStartInfo()

            ' This dialog is never shown here; it only carries the report path through its
            ' FileName and InitialDirectory properties.
            Dim openFile As New OpenFileDialog


            openFile.AddExtension = True
            openFile.CheckPathExists = True
            openFile.Filter = "Report File(data_center_report.html)|data_center_report.html"
            openFile.DefaultExt = "html"

            Dim reportFilePath As String

            ' dis_mode2 values 0 and 1 allow the lookup; any other value reaches the "not run"
            ' message at the matching Else.
            If ModeModule.dis_mode2 = 0 Or ModeModule.dis_mode2 = 1 Then
                Dim strImgPath As String

                ' The simulation folder is SimLoc joined to SimName. An empty SimName is rejected
                ' below even when SimLoc itself exists.
                strImgPath = SimLoc & "\" & SimName
                If Directory.Exists(strImgPath) And SimName <> "" Then

                    openFile.InitialDirectory = strImgPath
                    reportFilePath = strImgPath

                    ' Collapses a doubled separator left when SimLoc already ends in a backslash.
                    ' SimLoc "C:\Sims\" and SimName "Room" give "C:\Sims\\Room". The last
                    ' backslash is at index 8 and index 7 is also a backslash, so removing index 7
                    ' yields "C:\Sims\Room".
                    Dim patnLength As Integer = reportFilePath.LastIndexOf("\")

                    If reportFilePath.Chars(patnLength - 1) = "\" Then


                        reportFilePath = reportFilePath.Remove(patnLength - 1, 1)


                        openFile.InitialDirectory = reportFilePath
                        strImgPath = reportFilePath

                    End If

                    ' Either first main image means the report was already downloaded, so it is
                    ' opened locally without contacting RSF.
                    If (File.Exists(strImgPath & "\main_image-1.cvf") Or File.Exists(strImgPath & "\main_image-1.jpeg")) Then
                        openFile.FileName = strImgPath & "\data_center_report.html"


                        proc.FileName = "iexplore"
                        proc.Arguments = openFile.FileName                        'It opens the file for viewing by shell cmd
                        Dim im As Process
                        im = Diagnostics.Process.Start(proc)
                        ' Marks that a report has been shown. The value stays in the 0-or-1 range
                        ' accepted above, so later clicks take the same path.
                        ModeModule.dis_mode2 = 1
                    Else
                        ' Credentials live in the shared userName and userPasswd fields and are
                        ' requested only when both are empty. Each failure below clears them, so
                        ' the next click prompts again. Cancelling the prompt leaves before any
                        ' network call.
                        If userName = "" And userPasswd = "" Then
                            Dim rsfInfoDialog As New RSFUserInfoForm

                            If rsfInfoDialog.ShowDialog = Windows.Forms.DialogResult.OK Then

                                userName = rsfInfoDialog.userName.Text
                                userPasswd = rsfInfoDialog.userPasswd.Text
                            Else
                                Exit Sub
                            End If
                        End If

                        ' frmSimProgress is a modeless status window. It is shown before each slow
                        ' remote step, then closed and replaced by a fresh instance once the step
                        ' ends.
                        Dim frmSimProgress As New SimProgressForm
                        Dim cfdStatusData As New ArrayList


                        'Configure the service URL
                        Dim serviceUrl As String = Environ("RSFLib_URL")
                        ' The RSFLib_URL environment variable overrides the built-in service
                        ' address; an unset or empty value falls back to the default.
                        If String.IsNullOrEmpty(serviceUrl) Then
                            serviceUrl = "https://rsolve.fluent.com/fluent/services/MsgApi"
                        End If

                        'Create an object of CFD interface class
                        Dim cfdInterface As New Welvoro.RSFLib.FluentRsfInterface

                        Dim listItem As New ListViewItem
                        ' havingProjectLock is passed to GetProjectList; its value afterwards is
                        ' not read in this method.
                        Dim havingProjectLock As Boolean = True

                        frmSimProgress.Text = "CoolSim"
                        frmSimProgress.Label1.Text = "        Connecting to Remote Simulation Facility"
                        ' The Refresh calls repaint the main window and progress form before the
                        ' blocking Login call runs on the UI thread.
                        Refresh()
                        frmSimProgress.Show()
                        frmSimProgress.BringToFront()
                        frmSimProgress.Refresh()
                        ' Login reports failure through its return value. "connectionerror",
                        ' "loginerror" or Nothing each show a message, close the progress form,
                        ' clear the cached credentials and leave. Any other string is used as the
                        ' session id.
                        Dim sessionId As String = cfdInterface.Login(userName, userPasswd, serviceUrl)

                        If sessionId = "connectionerror" Then
                            MsgBox("Connection to RSF is not established. Please check your Internet connection and try again.", MsgBoxStyle.Information, "CoolSim Error")
                            frmSimProgress.Close()
                            userName = ""
                            userPasswd = ""

                            Exit Sub
                        ElseIf sessionId = "loginerror" Then
                            MsgBox("Connection to RSF is not established. Please check your RSF username and password and try again.", MsgBoxStyle.Information, "CoolSim Error")
                            frmSimProgress.Close()
                            userName = ""
                            userPasswd = ""

                            Exit Sub
                        ElseIf sessionId Is Nothing Then
                            MsgBox("Error while connecting to RSF.", MsgBoxStyle.Information, "CoolSim Error")
                            frmSimProgress.Close()
                            userName = ""
                            userPasswd = ""

                            Exit Sub
                        End If

                        ' Any exception while listing projects is treated as a connection failure
                        ' and gets the same cleanup of credentials and progress form.
                        Try
                            cfdStatusData = cfdInterface.GetProjectList(sessionId, havingProjectLock)
                            ' Sorting orders the comma-separated status lines as strings, which
                            ' also fixes the order in which runIDs is filled below.
                            cfdStatusData.Sort()
                            frmSimProgress.Close()
                        Catch ex As Exception
                            Dim msgString As String
                            Dim cr As String = vbNewLine
                            frmSimProgress.Close()
                            msgString = "Connection to RSF is not established. Please check the following and try again:" & cr
                            msgString &= "1. Your Internet Connection" & cr
                            msgString &= "2. Your Internet Proxy Settings" & cr
                            msgString &= "3. Your RSF Username and Password" & cr

                            MsgBox(msgString, MsgBoxStyle.Information, "CoolSim")
                            userName = ""
                            userPasswd = ""

                            Exit Sub
                        End Try

                        ' A closed form cannot be shown again, so a new instance is created for
                        ' the download steps.
                        frmSimProgress = New SimProgressForm

                        Dim index As Integer = 0

                        ' A Nothing list ends the click silently at the matching Else.
                        If (Not cfdStatusData Is Nothing) Then
                            Dim myRegex As New System.Text.RegularExpressions.Regex(",")
                            Dim splitPoint As Integer
                            ' runIDs has one slot per status line but is filled only for lines
                            ' whose second field equals 1, packed from index 0. rId remembers the
                            ' slot of the current line.
                            Dim runIDs(cfdStatusData.Count - 1) As Integer
                            Dim stringArray() As String

                            For splitPoint = 0 To cfdStatusData.Count - 1
                                ' Each status line is read as name,flag,runId,status. For example,
                                ' "Room_A,1,42,Completed" stores 42 in the next runIDs slot and
                                ' matches below when SimName is "Room A".
                                stringArray = myRegex.Split(CStr(cfdStatusData.Item(splitPoint)))
                                If CDbl(stringArray(1)) = 1 Then
                                    runIDs(index) = CInt(stringArray(2))
                                    Dim rId As Integer = index
                                    index += 1

                                    ' The comparison, RetrieveFiles and DeleteProject all use
                                    ' SimName with spaces replaced by underscores.
                                    If SimName.Replace(" ", "_") = stringArray(0) Then
                                        ' Only a matching project with status exactly "Completed"
                                        ' is downloaded; any other status shows a message and the
                                        ' loop continues with the remaining lines.
                                        If stringArray(3) = "Completed" Then
                                            Dim newSimName As String = SimName
                                            ' sPath ends with a backslash, so file names are
                                            ' appended to it directly.
                                            Dim sPath As String = SimLoc & "\" & newSimName & "\"
                                            ' Files go into the existing local simulation folder.
                                            ' Otherwise the user picks a parent folder and a new
                                            ' SimName folder is created there.
                                            If Directory.Exists(sPath) Then
                                                frmSimProgress = New SimProgressForm
                                                frmSimProgress.Text = "CoolSim"
                                                frmSimProgress.Label1.Text = "        File download is in progress"
                                                frmSimProgress.Show()
                                                frmSimProgress.BringToFront()
                                                Refresh()
                                                frmSimProgress.Refresh()

                                                ' The download has two phases: first only
                                                ' list_of_files.txt, then its names plus a fixed set
                                                ' in a second RetrieveFiles call. SortedList keys
                                                ' must be unique or Add throws, and entries are kept
                                                ' in key order, not insertion order.
                                                Dim filesSelected As System.Collections.SortedList = New SortedList
                                                filesSelected.Add("Main File ", "list_of_files.txt")
                                                ' Each remote call here is preceded by its own
                                                ' Login, and the returned session id replaces the
                                                ' previous one.
                                                sessionId = cfdInterface.Login(userName, userPasswd, serviceUrl)
                                                ' The run id is the runIDs slot filled for this same
                                                ' status line, passed as text, together with the
                                                ' local folder and the underscored project name.
                                                Dim retrievefile As Boolean = cfdInterface.RetrieveFiles(sessionId, sPath, newSimName.Replace(" ", "_"), filesSelected, CStr(runIDs(rId)))

                                                ' The index file is read only when the call returned
                                                ' True and the file is actually on disk.
                                                If (retrievefile = True And System.IO.File.Exists(sPath & "list_of_files.txt")) Then
                                                    Dim sr As System.IO.StreamReader = New System.IO.StreamReader(sPath & "list_of_files.txt")
                                                    Dim tmp As Integer
                                                    Dim cnt As Integer
                                                    ' The index holds a count N on its first line,
                                                    ' followed by N report names. Exactly N further
                                                    ' lines are read; past the end ReadLine returns
                                                    ' Nothing, which the check below treats like an
                                                    ' empty name.
                                                    cnt = CInt(sr.ReadLine())
                                                    ' Clearing removes the index entry so it is not
                                                    ' requested again in the second call.
                                                    filesSelected.Clear()

                                                    For tmp = 0 To cnt - 1
                                                        Dim reportName As String = sr.ReadLine()
                                                        ' A name is kept only if it is empty or
                                                        ' IsWithinFolder places it inside sPath; other names
                                                        ' are dropped without notice. Keys follow the line
                                                        ' position ("Report File 1", "Report File 2"), so
                                                        ' dropped names leave gaps in the numbering.
                                                        If String.IsNullOrEmpty(reportName) OrElse IsWithinFolder(sPath, reportName) Then
                                                            filesSelected.Add("Report File " & tmp + 1, reportName)
                                                        End If
                                                    Next
                                                    sr.Close()

                                                    ' Fixed journal and image files requested for every
                                                    ' completed run, added after the report names from
                                                    ' the index.
                                                    filesSelected.Add("CRAC FILE", "pp-crac-temperature.jou")
                                                    filesSelected.Add("Rack FILE", "pp-rackrow.jou")
                                                    filesSelected.Add("XDV FILE", "pp-xdvrow.jou")
                                                    filesSelected.Add("XDO FILE", "pp-xdorow.jou")
                                                    filesSelected.Add("Tile FILE", "pp-tilerow.jou")
                                                    filesSelected.Add("Tile FILE1", "pp-adaptivetile.jou")
                                                    filesSelected.Add("PDU FILE", "pp-pdu-temp.jou")
                                                    filesSelected.Add("CABLE_CUT0 FILE", "pp-cutout_in_open.jou")
                                                    filesSelected.Add("CABLE_CUT1 FILE", "pp-cutout_in_open2.jou")
                                                    filesSelected.Add("CABLE_CUT2 FILE", "pp-rack_cutout.jou")
                                                    filesSelected.Add("IMAGE FILE1", "temp_at_mid_plane_x_in_room.cvf")
                                                    filesSelected.Add("IMAGE FILE2", "temp_at_mid_plane_z_in_room.cvf")
                                                    filesSelected.Add("IMAGE FILE3", "temp_at_one_quat_plane_x_in_room.cvf")
                                                    filesSelected.Add("IMAGE FILE4", "temp_at_one_quat_plane_z_in_room.cvf")
                                                    filesSelected.Add("IMAGE FILE5", "temp_at_three_quat_plane_x_in_room.cvf")
                                                    filesSelected.Add("IMAGE FILE6", "temp_at_three_quat_plane_z_in_room.cvf")

                                                    ' The grill journal is requested only when
                                                    ' objRoom.Retplenum is True.
                                                    If objRoom.Retplenum Then
                                                        filesSelected.Add("Grill FILE", "pp-grill-data.jou")
                                                    End If
                                                    ' The second CRAC journal is requested only when
                                                    ' ArrAllDuctInfo holds at least one entry.
                                                    If ArrAllDuctInfo.Count > 0 Then
                                                        If Not filesSelected.Contains("pp-crac-temperature1.jou") Then
                                                            filesSelected.Add("CRAC FILE1", "pp-crac-temperature1.jou")
                                                        End If
                                                    End If
                                                    filesSelected.Add("XDV Flux FILE", "xdv-flux.jou")
                                                    filesSelected.Add("XDO Flux FILE", "xdo-flux.jou")
                                                    filesSelected.Add("Flux FILE", "rack-flux.jou")

                                                    sessionId = cfdInterface.Login(userName, userPasswd, serviceUrl)
                                                    ' The second call overwrites retrievefile, so the
                                                    ' check below reflects only this download.
                                                    retrievefile = cfdInterface.RetrieveFiles(sessionId, sPath, newSimName.Replace(" ", "_"), filesSelected, CStr(runIDs(rId)))

                                                    frmSimProgress.Close()
                                                    frmSimProgress = New SimProgressForm

                                                    ' Restores the normal pointer before any message or
                                                    ' browser launch.
                                                    Cursor = Windows.Forms.Cursors.Default

                                                    If retrievefile = True Then
                                                        ' The tiles page existing after download is taken as
                                                        ' the sign of a successful simulation. It is checked
                                                        ' under strImgPath, the possibly trimmed folder from
                                                        ' above, while the files were written to sPath.
                                                        If System.IO.File.Exists(strImgPath & "\flow_thru_tiles_img.html") Then
                                                            openFile.FileName = strImgPath & "\data_center_report.html"
                                                            proc.FileName = "iexplore"
                                                            proc.Arguments = openFile.FileName
                                                            Dim myProc As Process
                                                            myProc = Diagnostics.Process.Start(proc)
                                                            ModeModule.dis_mode2 = 1

                                                            ' After the report opens, the remote project is
                                                            ' deleted and the click ends; the delete result is
                                                            ' not checked.
                                                            sessionId = cfdInterface.Login(userName, userPasswd, serviceUrl)
                                                            Dim deleteStatus As Boolean = cfdInterface.DeleteProject(sessionId, SimName.Replace(" ", "_"))

                                                            Exit Sub
                                                        Else
                                                            ' Without the tiles page the remote project is still
                                                            ' deleted and a failure message shown, and the loop
                                                            ' then continues.
                                                            sessionId = cfdInterface.Login(userName, userPasswd, serviceUrl)
                                                            Dim deleteStatus As Boolean = cfdInterface.DeleteProject(sessionId, SimName.Replace(" ", "_"))
                                                            MsgBox("CFD Simulation has not completed successfully on Remote Simulation Facility. Please contact CoolSim support (support@vendor.example).", MsgBoxStyle.Information, "CoolSim")
                                                        End If
                                                    Else
                                                        ' A failed second download leaves at once and keeps
                                                        ' the remote project.
                                                        MsgBox("Files Retrieval Failed", MsgBoxStyle.OkOnly)
                                                        Exit Sub
                                                    End If
                                                Else
                                                    ' Reached when the first download fails or the index
                                                    ' file did not arrive.
                                                    Cursor = Windows.Forms.Cursors.Default
                                                    frmSimProgress.Close()
                                                    frmSimProgress = New SimProgressForm
                                                    MsgBox("File Retrieval Failed", MsgBoxStyle.OkOnly)
                                                    Exit Sub

                                                End If
                                            Else
                                                ' The folder chooser starts at SimLoc; Cancel ends
                                                ' the click.
                                                Dim fd As New FolderBrowserDialog
                                                fd.SelectedPath = SimLoc
                                                If fd.ShowDialog = Windows.Forms.DialogResult.OK Then
                                                    Dim newPath As String = fd.SelectedPath & "\" & newSimName
                                                    ' An existing folder of that name is never reused.
                                                    ' The user is told to choose another location, and
                                                    ' nothing is downloaded for this status line.
                                                    If Not Directory.Exists(newPath) Then
                                                        Directory.CreateDirectory(newPath)
                                                        sPath = newPath & "\"

                                                        ' The folder was just created, so this check
                                                        ' normally passes. The steps below repeat the
                                                        ' download of the other branch with sPath pointing
                                                        ' at the new folder.
                                                        If Directory.Exists(sPath) Then
                                                            frmSimProgress = New SimProgressForm
                                                            frmSimProgress.Text = "CoolSim"
                                                            frmSimProgress.Label1.Text = "        File download is in progress"
                                                            frmSimProgress.Show()
                                                            frmSimProgress.BringToFront()
                                                            Refresh()
                                                            frmSimProgress.Refresh()

                                                            Dim filesSelected As System.Collections.SortedList = New SortedList
                                                            filesSelected.Add("Main File ", "list_of_files.txt")
                                                            sessionId = cfdInterface.Login(userName, userPasswd, serviceUrl)
                                                            Dim retrievefile As Boolean = cfdInterface.RetrieveFiles(sessionId, sPath, newSimName.Replace(" ", "_"), filesSelected, CStr(runIDs(rId)))

                                                            If (retrievefile = True And System.IO.File.Exists(sPath & "list_of_files.txt")) Then
                                                                Dim sr As System.IO.StreamReader = New System.IO.StreamReader(sPath & "list_of_files.txt")
                                                                Dim tmp As Integer
                                                                Dim cnt As Integer
                                                                cnt = CInt(sr.ReadLine())
                                                                filesSelected.Clear()

                                                                For tmp = 0 To cnt - 1
                                                                    Dim reportName As String = sr.ReadLine()
                                                                    If String.IsNullOrEmpty(reportName) OrElse IsWithinFolder(sPath, reportName) Then
                                                                        filesSelected.Add("Report File " & tmp + 1, reportName)
                                                                    End If
                                                                Next
                                                                sr.Close()

                                                                ' Same fixed set as the other branch, added in a
                                                                ' different sequence. The SortedList still orders
                                                                ' them by key, so the result is the same.
                                                                filesSelected.Add("IMAGE FILE1", "temp_at_mid_plane_x_in_room.cvf")
                                                                filesSelected.Add("IMAGE FILE2", "temp_at_mid_plane_z_in_room.cvf")
                                                                filesSelected.Add("IMAGE FILE3", "temp_at_one_quat_plane_x_in_room.cvf")
                                                                filesSelected.Add("IMAGE FILE4", "temp_at_one_quat_plane_z_in_room.cvf")
                                                                filesSelected.Add("IMAGE FILE5", "temp_at_three_quat_plane_x_in_room.cvf")
                                                                filesSelected.Add("IMAGE FILE6", "temp_at_three_quat_plane_z_in_room.cvf")
                                                                filesSelected.Add("CRAC FILE", "pp-crac-temperature.jou")
                                                                filesSelected.Add("Rack FILE", "pp-rackrow.jou")
                                                                filesSelected.Add("XDV FILE", "pp-xdvrow.jou")
                                                                filesSelected.Add("XDO FILE", "pp-xdorow.jou")
                                                                filesSelected.Add("Tile FILE", "pp-tilerow.jou")
                                                                filesSelected.Add("Tile FILE1", "pp-adaptivetile.jou")
                                                                filesSelected.Add("PDU FILE", "pp-pdu-temp.jou")
                                                                filesSelected.Add("CABLE_CUT0 FILE", "pp-cutout_in_open.jou")
                                                                filesSelected.Add("CABLE_CUT1 FILE", "pp-cutout_in_open2.jou")
                                                                filesSelected.Add("CABLE_CUT2 FILE", "pp-rack_cutout.jou")

                                                                If objRoom.Retplenum Then
                                                                    filesSelected.Add("Grill FILE", "pp-grill-data.jou")
                                                                End If
                                                                If ArrAllDuctInfo.Count > 0 Then
                                                                    If Not filesSelected.Contains("pp-crac-temperature1.jou") Then
                                                                        filesSelected.Add("CRAC FILE1", "pp-crac-temperature1.jou")
                                                                    End If
                                                                End If
                                                                filesSelected.Add("XDV Flux FILE", "xdv-flux.jou")
                                                                filesSelected.Add("XDO Flux FILE", "xdo-flux.jou")
                                                                filesSelected.Add("Flux FILE", "rack-flux.jou")

                                                                sessionId = cfdInterface.Login(userName, userPasswd, serviceUrl)
                                                                retrievefile = cfdInterface.RetrieveFiles(sessionId, sPath, newSimName.Replace(" ", "_"), filesSelected, CStr(runIDs(rId)))

                                                                frmSimProgress.Close()
                                                                frmSimProgress = New SimProgressForm

                                                                Cursor = Windows.Forms.Cursors.Default

                                                                If retrievefile = True Then
                                                                    ' Here both the tiles page check and the report path
                                                                    ' use sPath, the newly created folder.
                                                                    If System.IO.File.Exists(sPath & "flow_thru_tiles_img.html") Then
                                                                        openFile.FileName = sPath & "data_center_report.html"
                                                                        proc.FileName = "iexplore"
                                                                        proc.Arguments = openFile.FileName
                                                                        Dim myProc As Process
                                                                        myProc = Diagnostics.Process.Start(proc)
                                                                        ModeModule.dis_mode2 = 1
                                                                        sessionId = cfdInterface.Login(userName, userPasswd, serviceUrl)
                                                                        Dim deleteStatus As Boolean = cfdInterface.DeleteProject(sessionId, SimName.Replace(" ", "_"))

                                                                        Exit Sub
                                                                    Else
                                                                        sessionId = cfdInterface.Login(userName, userPasswd, serviceUrl)
                                                                        Dim deleteStatus As Boolean = cfdInterface.DeleteProject(sessionId, SimName.Replace(" ", "_"))
                                                                        MsgBox("CFD Simulation has not completed successfully on Remote Simulation Facility. Please contact CoolSim support (support@vendor.example).", MsgBoxStyle.Information, "CoolSim")
                                                                    End If
                                                                Else
                                                                    MsgBox("Files Retrieval Failed", MsgBoxStyle.OkOnly)
                                                                    Exit Sub
                                                                End If
                                                            Else
                                                                Cursor = Windows.Forms.Cursors.Default
                                                                frmSimProgress.Close()
                                                                frmSimProgress = New SimProgressForm
                                                                MsgBox("File Retrieval Failed", MsgBoxStyle.OkOnly)
                                                                Exit Sub
                                                            End If
                                                        End If
                                                    Else
                                                        MsgBox("The directory " & Chr(34) & newSimName & Chr(34) & " already exists at the specified location, please provide some other location", MsgBoxStyle.Information, "CoolSim")
                                                    End If
                                                Else
                                                    Exit Sub
                                                End If
                                            End If

                                        Else
                                            ' Shown for each matching status line whose status is
                                            ' not "Completed".
                                            MsgBox("CFD Simulation has not yet completed.")
                                        End If
                                    End If
                                End If
                            Next
                        Else
                            Exit Sub
                        End If
                    End If
                Else
                    ' Reached when the simulation folder is missing or SimName is empty.
                    MsgBox("You have not run the CFD Simulation for this model. Click on Run to start the Simulation.", MsgBoxStyle.OkOnly)
                End If
            Else
                MsgBox("You have not run the CFD Simulation for this model. Click on Run to start the Simulation.", MsgBoxStyle.OkOnly)
            End If


        Else
            ' With dis_mode1 nonzero, dis_mode2 = 2 gives the "not run" message; any other value
            ' only re-enables the window's minimize and maximize boxes.
            If ModeModule.dis_mode2 = 2 Then

                MsgBox("You have not run the CFD Simulation for this model. Click on Run to start the Simulation.", MsgBoxStyle.OkOnly)
            Else
                Me.MinimizeBox = True
                Me.MaximizeBox = True


            End If
        End If
    End Sub

    ''' <summary>
    ''' Resolves fileName against baseFolder and returns True only when the full path stays under
    ''' that folder. Base "C:\Sims\Room" with "a.html" gives "C:\Sims\Room\a.html", which is True.
    ''' "..\b.html" gives "C:\Sims\b.html", which is False. A rooted fileName replaces the base in
    ''' Path.Combine and is checked as is. Any exception, such as one from invalid path characters,
    ''' returns False.
    ''' </summary>
    Private Shared Function IsWithinFolder(ByVal baseFolder As String, ByVal fileName As String) As Boolean
        Try
            Dim basePath As String = Path.GetFullPath(baseFolder)
            ' The trailing separator stops a sibling such as "C:\Sims\Room2\x" from passing the
            ' prefix test against base "C:\Sims\Room".
            If Not basePath.EndsWith(Path.DirectorySeparatorChar.ToString()) Then
                basePath &= Path.DirectorySeparatorChar
            End If
            Dim fullPath As String = Path.GetFullPath(Path.Combine(baseFolder, fileName))
            ' The comparison ignores case, so "c:\sims\room\a.html" still counts as inside
            ' "C:\Sims\Room\".
            Return fullPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
