' Opens the HTML data-center report for a parametric simulation trial, first downloading that
' trial's result files from the RSF service when they are not already on disk.
' showReportForParametric builds the local project folder from SimLoc and SimName. If the trial
' folder already holds a main_image-1 file, it launches iexplore on the local report straight
' away. Otherwise it logs in, asking for credentials only when none are cached, and fetches the
' remote project list. For the entry matching this simulation it downloads list_of_files.txt, then
' the listed files for the chosen trials plus a tile journal, either into the existing project
' folder or into a new folder the user picks. After the download GenrateParaFolders runs and the
' report of the last handled trial is opened, with the shared fields userName, userPasswd and the
' ModeModule flags read and updated along the way.
Imports System.Math
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Imports Welvoro.Comm
Imports Welvoro.Comm.Graphics
Imports Welvoro.RSFLib





Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Dflag picks the trials that are handled. A value of 9 walks the entries of ArrAllParaSim and
    ''' opens the last completed one; a value of 1 handles trial 0 plus TrialId. TrialId is read
    ''' only on the Dflag = 1 paths. With any other Dflag value filetoLoad stays unset, and no
    ''' report files are put on the download list beyond the tile journal.
    ''' </summary>
    Private Sub showReportForParametric(ByVal Dflag As Integer, ByVal TrialId As Integer)
        ' Both objects exist only while dis_mode1 is 0. opendlg is never shown; its FileName just
        ' carries the report path that is handed to processinfo.Arguments.
        Dim processinfo As System.Diagnostics.ProcessStartInfo
        Dim opendlg As OpenFileDialog

        ' The whole report flow runs only when ModeModule.dis_mode1 is 0. Any other value goes to
        ' the Else branch at the end, which either warns (dis_mode2 = 2) or re-enables the
        ' window's minimize and maximize boxes.
        If ModeModule.dis_mode1 = 0 Then
            processinfo = New System.Diagnostics.ProcessStartInfo
            opendlg = New OpenFileDialog
            opendlg.AddExtension = True
            opendlg.CheckPathExists = True
            opendlg.Filter = "Report File(data_center_report.html)|data_center_report.html"
            opendlg.DefaultExt = "html"
            ' dis_mode2 values 0 and 1 let the flow go on, and every report launch below sets it
            ' to 1. Any other value gets the "not run" message.
            If ModeModule.dis_mode2 = 0 Or ModeModule.dis_mode2 = 1 Then
                Dim SimDataPath As String
                ' For example, SimLoc "C:\Sims" and SimName "DC" give "C:\Sims\DC".
                SimDataPath = SimLoc & "\" & SimName
                ' And does not short-circuit, so both tests are evaluated. An empty SimName is
                ' rejected even when SimLoc & "\" exists as a folder.
                If System.IO.Directory.Exists(SimDataPath) And SimName <> "" Then
                    opendlg.InitialDirectory = SimDataPath
                    Dim strFolderName As String
                    strFolderName = SimDataPath
                    Dim pos As Integer
                    ' This collapses a doubled separator. If SimLoc is "C:\Sims\", the path is
                    ' "C:\Sims\\DC": pos is the index of the last backslash, the character before
                    ' it is also a backslash, and removing it gives "C:\Sims\DC". strFolderName
                    ' then holds the project folder that every report path below is built from.
                    pos = strFolderName.LastIndexOf("\")
                    If strFolderName.Chars(pos - 1) = "\" Then
                        strFolderName = strFolderName.Remove(pos - 1, 1)
                        opendlg.InitialDirectory = strFolderName
                        SimDataPath = strFolderName
                    End If

                    Dim TrialN As Integer
                    Dim filetoLoad As String
                    ' The last completed trial id is used only by the quick local check under
                    ' Dflag = 9. The download paths work out their own id further down.
                    TrialN = ReturnLastCompleteTrialID()

                    ' With TrialN 4, SimDataPath becomes "C:\Sims\DC\DC4" and filetoLoad becomes
                    ' "\data_center_report4.html". A trial folder is the simulation name followed
                    ' directly by the trial number.
                    If Dflag = 9 Then
                        SimDataPath = SimDataPath & "\" & SimName & TrialN.ToString

                        filetoLoad = "\data_center_report" & TrialN.ToString & ".html"
                    ElseIf Dflag = 1 Then

                        SimDataPath = SimDataPath & "\" & SimName & TrialId.ToString
                        filetoLoad = "\data_center_report" & TrialId.ToString & ".html"
                    End If

                    ' Results count as local when either main_image-1.cvf or main_image-1.jpeg
                    ' sits in the trial folder, and then nothing is downloaded. Or evaluates both
                    ' File.Exists calls.
                    If System.IO.File.Exists(SimDataPath & "\main_image-1.cvf") Or System.IO.File.Exists(SimDataPath & "\main_image-1.jpeg") Then
                        ' The report is opened from the project folder, not from the trial folder,
                        ' e.g. "C:\Sims\DC\data_center_report4.html".
                        opendlg.FileName = strFolderName & filetoLoad
                        processinfo.FileName = "iexplore"
                        processinfo.Arguments = opendlg.FileName
                        Dim proc, proc1 As System.Diagnostics.Process
                        proc = System.Diagnostics.Process.Start(processinfo)
                        ' Marks that a report has been shown; the dis_mode2 check above accepts 1
                        ' on later calls.
                        ModeModule.dis_mode2 = 1
                    Else
                        ' The credentials dialog appears only when both cached values are empty.
                        ' The login and project-list failures below clear both, so the next call
                        ' asks again. Cancelling the dialog leaves the method with nothing
                        ' downloaded or opened.
                        If userName = "" And userPasswd = "" Then
                            Dim userinfoForm As RSFUserInfoForm
                            userinfoForm = New RSFUserInfoForm
                            If userinfoForm.ShowDialog() = DialogResult.OK Then
                                userName = userinfoForm.userName.Text
                                userPasswd = userinfoForm.userPasswd.Text
                            Else
                                Exit Sub
                            End If
                        End If
                        Dim ProgressForm As SimProgressForm
                        ProgressForm = New SimProgressForm
                        Dim ProjectListArray As New ArrayList
                        ' When the RSFLib_URL environment variable is set and not empty, it
                        ' replaces the built-in service address passed to every Login call.
                        Dim strRSFUrl As String = Environ("RSFLib_URL")
                        If String.IsNullOrEmpty(strRSFUrl) Then
                            strRSFUrl = "https://rsolve.fluent.com/fluent/services/MsgApi"
                        End If
                        Dim objRsfLib As FluentRsfInterface = New FluentRsfInterface
                        Dim itm As System.Windows.Forms.ListViewItem
                        itm = New ListViewItem
                        ' archFalg is passed unchanged to GetProjectList.
                        Dim archFalg As Boolean = True
                        ProgressForm.Text = "CoolSim"
                        ProgressForm.Label1.Text = "        Connecting to Remote Simulation Facility"
                        ' The main window is repainted and the progress form is shown before
                        ' Login, because Login and the later RetrieveFiles calls run on this UI
                        ' thread and block it until they return.
                        Refresh()
                        ProgressForm.Show()
                        ProgressForm.BringToFront()
                        ProgressForm.Refresh()
                        ' Login yields a session id, one of the strings "connectionerror" or
                        ' "loginerror", or Nothing. Each of the three error outcomes closes the
                        ' progress form, clears the cached credentials and falls through to the
                        ' end of the method without downloading.
                        Dim session_ID As String = objRsfLib.Login(userName, userPasswd, strRSFUrl)
                        'mod-start 131208-002 change v410- changes in RSFLib
                        If (session_ID = "connectionerror") Then
                            'mod-end 131208-002 change v410- changes in RSFLib
                            MsgBox("Connection to RSF is not established. Please check your Internet connection and try again.", MsgBoxStyle.Information, "CoolSim Error")
                            ProgressForm.Close()
                            userName = ""
                            userPasswd = ""
                        ElseIf (session_ID = "loginerror") Then
                            MsgBox("Connection to RSF is not established. Please check your RSF username and password and try again.", MsgBoxStyle.Information, "CoolSim Error")
                            ProgressForm.Close()
                            userName = ""
                            userPasswd = ""
                        ElseIf (session_ID Is Nothing) Then
                            MsgBox("Error while connecting to RSF.", MsgBoxStyle.Information, "CoolSim Error")
                            ProgressForm.Close()
                            userName = ""
                            userPasswd = ""
                        Else

                            ' The project list is sorted in place. Any exception from the call or
                            ' the sort closes the progress form, shows a combined troubleshooting
                            ' message, clears the credentials and leaves the method.
                            Try
                                ProjectListArray = objRsfLib.GetProjectList(session_ID, archFalg)
                                ProjectListArray.Sort()
                                ProgressForm.Close()
                            Catch ex As Exception
                                ProgressForm.Close()
                                Dim strEx As String
                                Dim strNewLine As String = vbNewLine
                                strEx = "Connection to RSF is not established. Please check the following and try again:" & strNewLine
                                strEx = strEx & "1. Your Internet Connection" & strNewLine
                                strEx = strEx & "2. Your Internet Proxy Settings" & strNewLine
                                strEx = strEx & "3. Your RSF Username and Password" & strNewLine
                                MsgBox(strEx, MsgBoxStyle.Information, "CoolSim")
                                userName = ""
                                userPasswd = ""
                                Exit Sub
                            End Try
                            ' The closed progress form is replaced with a fresh one that has not
                            ' been shown, so the later Close calls act on this new instance.
                            ProgressForm = New SimProgressForm
                            Dim arrCnt As Integer = 0
                            If Not (ProjectListArray Is Nothing) Then
                                ' Each project-list entry is one comma-separated string. Field 0
                                ' is the remote project name, field 1 a flag compared with 1,
                                ' field 2 the trial id and field 3 the status text, e.g.
                                ' "My_DC,1,57,Completed".
                                Dim strTokens As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex(",")
                                Dim arrTrials() As Integer
                                Dim index As Integer
                                Dim trailAndStatusArray() As String
                                ' The upper bound Count - 1 gives one slot per entry. Only entries
                                ' whose flag is 1 fill it, in sorted order, and arrCnt counts
                                ' them.
                                ReDim arrTrials(ProjectListArray.Count - 1)
                                index = 0
                                For incrmnt = 0 To ProjectListArray.Count - 1
                                    trailAndStatusArray = strTokens.Split(ProjectListArray(incrmnt))

                                    ' The string field is converted for the comparison with the
                                    ' integer 1, so "1" matches. Entries with any other flag are
                                    ' skipped entirely.
                                    If (trailAndStatusArray(1) = 1) Then

                                        arrTrials(arrCnt) = CInt(trailAndStatusArray(2)) 'Stroing Trial ID
                                        ' index points at the slot just filled, so
                                        ' arrTrials(index) is the trial id of the current entry.
                                        ' That id goes to every RetrieveFiles call made for this
                                        ' entry.
                                        index = arrCnt
                                        arrCnt = arrCnt + 1

                                        ' Remote project names use underscores for spaces, so
                                        ' SimName "My DC" matches "My_DC". The loop does not stop
                                        ' at the first match; it stops only when a path below
                                        ' exits the method.
                                        If (SimName.Replace(" ", "_") = trailAndStatusArray(0)) Then
                                            Dim BACK As String
                                            Dim ProjectDir As String
                                            Dim success As Boolean
                                            ' Only the exact status text "Completed" starts a
                                            ' download. Any other status shows the "not yet
                                            ' completed" message and the loop moves on.
                                            If (trailAndStatusArray(3) = "Completed") Then
                                                ' This array gets ArrAllParaSim.Count + 2 empty
                                                ' slots. The existing-folder branch replaces it with
                                                ' the result of CheckParaSimStatus.
                                                Dim ParaSimStatusList(ArrAllParaSim.Count + 1) As String
                                                ' BACK keeps the local simulation name with its
                                                ' spaces. Only the remote project argument of
                                                ' RetrieveFiles gets underscores.
                                                BACK = SimName
                                                ProjectDir = SimLoc & "\" & BACK & "\"
                                                ' When SimLoc\BACK\ exists, files are downloaded
                                                ' into it. Otherwise the user chooses a new parent
                                                ' folder in the Else branch.
                                                If (System.IO.Directory.Exists(ProjectDir)) Then
                                                    ProgressForm = New SimProgressForm
                                                    ProgressForm.Text = "CoolSim"
                                                    ProgressForm.Label1.Text = "        File download is in progress"
                                                    ProgressForm.Show()
                                                    ProgressForm.BringToFront()
                                                    Me.Refresh()
                                                    ProgressForm.Refresh()
                                                    ' The SortedList maps a key to a remote file name,
                                                    ' and RetrieveFiles receives the whole list in one
                                                    ' call. Add throws on a repeated key, which is why
                                                    ' the keys built below combine trial and file
                                                    ' indexes.
                                                    Dim FileListArray As SortedList = New SortedList
                                                    ' CoolSimpara.log is requested only when it is
                                                    ' missing locally. A new Login precedes each
                                                    ' RetrieveFiles call in this method.
                                                    If Not (System.IO.File.Exists(ProjectDir & "CoolSimpara.log")) Then
                                                        FileListArray.Add("LOG FILE11", "CoolSimpara.log")
                                                        session_ID = objRsfLib.Login(userName, userPasswd, strRSFUrl)
                                                        success = objRsfLib.RetrieveFiles(session_ID, ProjectDir, BACK.Replace(" ", "_"), FileListArray, arrTrials(index))
                                                    End If
                                                    ' The status list is taken after the optional log
                                                    ' download. Slot i holds the status of trial i and
                                                    ' is compared without regard to case with
                                                    ' "completed" and "failed".
                                                    ParaSimStatusList = CheckParaSimStatus()
                                                    FileListArray.Clear()
                                                    ' list_of_files.txt is fetched on every run; its
                                                    ' contents decide which result files are requested
                                                    ' next.
                                                    FileListArray.Add("Main File ", "list_of_files.txt")
                                                    session_ID = objRsfLib.Login(userName, userPasswd, strRSFUrl)
                                                    success = objRsfLib.RetrieveFiles(session_ID, ProjectDir, BACK.Replace(" ", "_"), FileListArray, arrTrials(index))
                                                    ' The download must report success and the list file
                                                    ' must exist; And evaluates both conditions.
                                                    If (success = True) And (System.IO.File.Exists(ProjectDir & "list_of_files.txt")) Then
                                                        ProjectDir = SimLoc & "\" & BACK & "\"

                                                        Dim ListFileStream As System.IO.StreamReader
                                                        ' The list file holds a count n on its first line,
                                                        ' then n file names, e.g. "2", "report.html",
                                                        ' "tiles.png". The count is converted implicitly to
                                                        ' Integer, and this conversion is outside the Try
                                                        ' below. FileNames has upper bound fileCount, so its
                                                        ' last slot stays Nothing. Slots whose line was
                                                        ' missing, where ReadLine returned Nothing, are
                                                        ' skipped by the Nothing checks.
                                                        ListFileStream = New System.IO.StreamReader(ProjectDir & "list_of_files.txt")
                                                        Dim fileCount As Integer
                                                        fileCount = ListFileStream.ReadLine()
                                                        Dim FileNames(fileCount) As String
                                                        For i = 0 To fileCount - 1
                                                            FileNames(i) = ListFileStream.ReadLine()
                                                        Next
                                                        ListFileStream.Close()
                                                        FileListArray.Clear()
                                                        Dim strFailedTrialNames As String
                                                        Dim id As Integer
                                                        Dim i1 As Integer
                                                        strFailedTrialNames = ""
                                                        ' The Catch is empty, so any exception while the
                                                        ' list is built stops the building silently. Such an
                                                        ' exception can be a status index out of range or a
                                                        ' name without a dot. Entries added so far still go
                                                        ' out with the tile journal.
                                                        Try
                                                            If (ArrAllParaSim.Count > 0) Then

                                                                ' i1 runs from 0 to ArrAllParaSim.Count inclusive,
                                                                ' so Count + 1 slots of ParaSimStatusList are read.
                                                                If (Dflag = 9) Then
                                                                    Dim ArraySimCount As Integer
                                                                    ArraySimCount = ArrAllParaSim.Count
                                                                    For i1 = 0 To ArraySimCount
                                                                        If (ParaSimStatusList(i1).ToLower = "completed") Then

                                                                            Dim limit As Integer
                                                                            ' id ends as the index of the last completed trial
                                                                            ' in the loop, and that trial's report is the one
                                                                            ' opened later.
                                                                            id = i1
                                                                            limit = fileCount - 1
                                                                            For j = 0 To limit

                                                                                If Not (FileNames(j) Is Nothing) Then
                                                                                    Dim firstFile As String
                                                                                    Dim secondFile As String
                                                                                    Dim thirdFile As String


                                                                                    ' A listed name "report.html" with i1 = 3 gives
                                                                                    ' firstFile "report", secondFile ".html" and
                                                                                    ' thirdFile "report_3.html". Remote file names
                                                                                    ' therefore carry the trial number before the
                                                                                    ' extension.
                                                                                    firstFile = FileNames(j).Substring(0, FileNames(j).LastIndexOf("."))
                                                                                    secondFile = FileNames(j).Substring(FileNames(j).LastIndexOf("."), FileNames(j).Length - FileNames(j).LastIndexOf("."))
                                                                                    thirdFile = firstFile & "_" & i1.ToString() & secondFile
                                                                                    ' A file already present in the local trial folder
                                                                                    ' is not requested again. ProjectDir ends in a
                                                                                    ' backslash, so the tested path looks like
                                                                                    ' "C:\Sims\DC\\DC3\report.html".
                                                                                    If (System.IO.File.Exists(ProjectDir & "\" & BACK & i1.ToString() & "\" & FileNames(j).ToString()) = False) Then
                                                                                        ' The key repeats the trial index and adds the file
                                                                                        ' index: i1 = 3 and j = 12 give "Report File 3312".
                                                                                        FileListArray.Add("Report File " & i1 & i1 & j, thirdFile)
                                                                                    End If
                                                                                End If


                                                                            Next
                                                                        ElseIf (ParaSimStatusList(i1).ToLower() = "failed") Then
                                                                            ' Failed trials collect as "Trial1,Trial4," and the
                                                                            ' trailing comma is removed before the message.
                                                                            strFailedTrialNames = strFailedTrialNames & "Trial" & i1.ToString() & ","
                                                                        End If
                                                                    Next
                                                                ElseIf (Dflag = 1) Then 'RUN SINGLE
                                                                    ' For a single run, trial 0 is checked first with an
                                                                    ' "_0" suffix, then the selected TrialId.
                                                                    If (ParaSimStatusList(0).ToLower = "completed") Then
                                                                        ' id starts at 0 here and becomes TrialId below when
                                                                        ' that trial has completed.
                                                                        id = 0
                                                                        Dim limit As Integer
                                                                        limit = fileCount - 1
                                                                        For j = 0 To limit

                                                                            If Not (FileNames(j) Is Nothing) Then
                                                                                Dim firstFile As String
                                                                                Dim secondFile As String
                                                                                Dim thirdFile As String
                                                                                firstFile = FileNames(j).Substring(0, FileNames(j).LastIndexOf("."))
                                                                                secondFile = FileNames(j).Substring(FileNames(j).LastIndexOf("."), FileNames(j).Length - FileNames(j).LastIndexOf("."))
                                                                                thirdFile = firstFile & "_0" & secondFile

                                                                                If (System.IO.File.Exists(ProjectDir & "\" & BACK & "0\" & FileNames(j).ToString) = False) Then
                                                                                    ' i1 keeps its default 0 on this path because the
                                                                                    ' Dflag = 9 loop did not run, so j = 5 gives the key
                                                                                    ' "Report File 05".
                                                                                    FileListArray.Add("Report File " & i1 & j, thirdFile)
                                                                                End If
                                                                            End If


                                                                        Next
                                                                    ElseIf (ParaSimStatusList(0).ToLower() = "failed") Then 'NOt requird
                                                                        ' A failed trial 0 is reported as "Trial0".
                                                                        strFailedTrialNames = strFailedTrialNames & "Trial0,"
                                                                    End If

                                                                    'For the Selected Trial ID
                                                                    If (ParaSimStatusList(TrialId).ToLower() = "completed") Then
                                                                        id = TrialId
                                                                        Dim limit As Integer
                                                                        limit = fileCount - 1
                                                                        For j = 0 To limit

                                                                            If Not (FileNames(j) Is Nothing) Then
                                                                                Dim firstFile As String
                                                                                Dim secondFile As String
                                                                                Dim thirdFile As String
                                                                                firstFile = FileNames(j).Substring(0, FileNames(j).LastIndexOf("."))
                                                                                secondFile = FileNames(j).Substring(FileNames(j).LastIndexOf("."), FileNames(j).Length - FileNames(j).LastIndexOf("."))
                                                                                thirdFile = firstFile & "_" & TrialId.ToString() & secondFile

                                                                                If (System.IO.File.Exists(ProjectDir & "\" & BACK & TrialId.ToString & "\" & FileNames(j).ToString) = False) Then
                                                                                    ' The key joins TrialId and j, so TrialId 2 and j 5
                                                                                    ' give "Report File 25"; the remote name is e.g.
                                                                                    ' "report_2.html".
                                                                                    FileListArray.Add("Report File " & TrialId & j, thirdFile)
                                                                                End If
                                                                            End If
                                                                        Next
                                                                    ElseIf (ParaSimStatusList(TrialId).ToLower() = "failed") Then
                                                                        ' The selected trial is appended as a bare number,
                                                                        ' so a failed trial 0 and trial 2 read "Trial0,2" in
                                                                        ' the message.
                                                                        strFailedTrialNames = strFailedTrialNames & TrialId.ToString() & ","
                                                                    End If

                                                                End If
                                                            End If
                                                        Catch ex As Exception
                                                        End Try
                                                        ' The tile journal is requested on every download,
                                                        ' even when no report files were added.
                                                        FileListArray.Add("Tile FILE1", "pp-adaptivetile.jou")
                                                        session_ID = objRsfLib.Login(userName, userPasswd, strRSFUrl)
                                                        ' One RetrieveFiles call fetches the whole list into
                                                        ' ProjectDir under the trial id of the matching
                                                        ' project entry.
                                                        success = objRsfLib.RetrieveFiles(session_ID, ProjectDir, BACK.Replace(" ", "_"), FileListArray, arrTrials(index))
                                                        ProgressForm.Close()
                                                        ProgressForm = New SimProgressForm
                                                        ' The progress form is closed and the cursor reset
                                                        ' whatever the download result.
                                                        Me.Cursor = Cursors.Default
                                                        If success Then
                                                            ' GenrateParaFolders runs after each download
                                                            ' attempt, whether it succeeded or not.
                                                            GenrateParaFolders()
                                                            'This part of the code loads the previously stored simulation results
                                                            SimDataPath = strFolderName
                                                            If Dflag = 9 Then
                                                                ' The presence of flow_thru_tiles_img.html marks the
                                                                ' download as complete; id 2 gives
                                                                ' "C:\Sims\DC\DC2\flow_thru_tiles_img.html".
                                                                If (System.IO.File.Exists(SimDataPath & "\" & BACK & id.ToString() & "\flow_thru_tiles_img.html")) Then
                                                                    If (strFailedTrialNames <> "") Then
                                                                        ' The trailing comma is dropped: "Trial1,Trial4,"
                                                                        ' becomes "Trial1,Trial4".
                                                                        strFailedTrialNames = strFailedTrialNames.Substring(0, (strFailedTrialNames.Length - 1))
                                                                        MsgBox("CFD Simulation for " & strFailedTrialNames & " has not completed successfully on Remote Simulation Facility. Please contact CoolSim support (help@vendor.example).", MsgBoxStyle.Information, "CoolSim")
                                                                    End If
                                                                    ' The opened report belongs to trial id and sits in
                                                                    ' the project folder, e.g.
                                                                    ' "C:\Sims\DC\data_center_report2.html".
                                                                    opendlg.FileName = SimDataPath & "\data_center_report" & id.ToString() & ".html"
                                                                    processinfo.FileName = "iexplore"
                                                                    processinfo.Arguments = opendlg.FileName
                                                                    Dim proc3 As System.Diagnostics.Process
                                                                    proc3 = System.Diagnostics.Process.Start(processinfo)
                                                                    ModeModule.dis_mode2 = 1

                                                                    ' A new Login is made after the launch, and Exit Sub
                                                                    ' ends the project-list loop as well.
                                                                    session_ID = objRsfLib.Login(userName, userPasswd, strRSFUrl)
                                                                    Exit Sub
                                                                Else
                                                                    ' After this message the Dflag = 1 block is skipped,
                                                                    ' because Dflag is 9, and the loop moves to the next
                                                                    ' entry.
                                                                    MsgBox("File download is not complete Please try to download again", MsgBoxStyle.Information, "CoolSim")
                                                                End If
                                                            End If
                                                            ' For a single run, id is TrialId when that trial
                                                            ' completed, otherwise 0 when trial 0 completed.
                                                            If (Dflag = 1) Then
                                                                If (System.IO.File.Exists(SimDataPath & "\" & BACK & id.ToString() & "\flow_thru_tiles_img.html")) Then
                                                                    SimDataPath = strFolderName
                                                                    If (strFailedTrialNames <> "") Then
                                                                        strFailedTrialNames = strFailedTrialNames.Substring(0, (strFailedTrialNames.Length - 1))
                                                                        MsgBox("CFD Simulation for " & strFailedTrialNames & " has not completed successfully on Remote Simulation Facility. Please contact CoolSim support (help@vendor.example).", MsgBoxStyle.Information, "CoolSim")
                                                                    End If


                                                                    ' The report path follows the same pattern as the
                                                                    ' Dflag = 9 case, using the id chosen for the single
                                                                    ' run.
                                                                    opendlg.FileName = SimDataPath & "\data_center_report" & id.ToString() & ".html"
                                                                    processinfo.FileName = "iexplore"
                                                                    processinfo.Arguments = opendlg.FileName
                                                                    Dim proc3 As System.Diagnostics.Process
                                                                    proc3 = System.Diagnostics.Process.Start(processinfo)
                                                                    ModeModule.dis_mode2 = 1

                                                                    session_ID = objRsfLib.Login(userName, userPasswd, strRSFUrl)
                                                                    Exit Sub
                                                                Else
                                                                    MsgBox("File download is not complete Please try to download again", MsgBoxStyle.Information, "CoolSim")
                                                                End If
                                                            End If
                                                        Else
                                                            ' RetrieveFiles reported failure; the folders are
                                                            ' still generated before the message and the method
                                                            ' exits.
                                                            GenrateParaFolders()
                                                            MsgBox("Files Retrieval Failed.Please try to download again", MsgBoxStyle.Information, "CoolSim")
                                                            Exit Sub
                                                        End If
                                                    Else
                                                        ' list_of_files.txt was not obtained, so no result
                                                        ' files are requested and the method exits.
                                                        Me.Cursor = Cursors.Default
                                                        ProgressForm.Close()
                                                        ProgressForm = New SimProgressForm
                                                        GenrateParaFolders()
                                                        MsgBox("File Retrieval Failed.Please try to download again", MsgBoxStyle.Information, "CoolSim")
                                                        Exit Sub
                                                    End If
                                                Else
                                                    'This part is saving the new files at a new location
                                                    Dim DestDialog As FolderBrowserDialog

                                                    ' The folder dialog starts at SimLoc. The new
                                                    ' project folder is the chosen path plus BACK, and
                                                    ' it must not exist yet.
                                                    DestDialog = New FolderBrowserDialog
                                                    DestDialog.SelectedPath = SimLoc

                                                    If (DestDialog.ShowDialog() = DialogResult.OK) Then
                                                        Dim newDest As String
                                                        newDest = DestDialog.SelectedPath + "\" + BACK
                                                        If Not (System.IO.Directory.Exists(newDest)) Then
                                                            System.IO.Directory.CreateDirectory(newDest)
                                                            ProjectDir = newDest + "\"
                                                            ' The folder just created is confirmed before the
                                                            ' progress form is shown and the download starts.
                                                            If (System.IO.Directory.Exists(ProjectDir)) Then
                                                                ProgressForm = New SimProgressForm
                                                                ProgressForm.Text = "CoolSim"
                                                                ProgressForm.Label1.Text = "        File download is in progress"
                                                                ProgressForm.Show()
                                                                ProgressForm.BringToFront()
                                                                Me.Refresh()
                                                                ProgressForm.Refresh()
                                                                Dim FileListArray As SortedList = New SortedList


                                                                ' Unlike the existing-folder branch, this branch
                                                                ' requests no log and does not call
                                                                ' CheckParaSimStatus; the status lookups below read
                                                                ' ParaSimStatusList as declared above.
                                                                FileListArray.Add("Main File ", "list_of_files.txt")
                                                                session_ID = objRsfLib.Login(userName, userPasswd, strRSFUrl)
                                                                success = objRsfLib.RetrieveFiles(session_ID, ProjectDir, BACK.Replace(" ", "_"), FileListArray, arrTrials(index))
                                                                If (success = True) And (System.IO.File.Exists(ProjectDir & "list_of_files.txt")) Then

                                                                    Dim ListFileStream As System.IO.StreamReader

                                                                    ListFileStream = New System.IO.StreamReader(ProjectDir & "list_of_files.txt")
                                                                    Dim fileCount As Integer
                                                                    ' The list file has the same format as in the
                                                                    ' existing-folder branch: a count line, then that
                                                                    ' many names.
                                                                    fileCount = ListFileStream.ReadLine()
                                                                    Dim FileNames(fileCount) As String

                                                                    For i = 0 To fileCount - 1
                                                                        FileNames(i) = ListFileStream.ReadLine()
                                                                    Next
                                                                    ListFileStream.Close()
                                                                    FileListArray.Clear()
                                                                    Dim strFailedTrialNames As String
                                                                    Dim id As Integer
                                                                    Dim i1 As Integer
                                                                    strFailedTrialNames = ""
                                                                    If (ArrAllParaSim.Count > 0) Then
                                                                        If (Dflag = 9) Then
                                                                            Dim ArraySimCount As Integer
                                                                            ' Here the loop bound is Count - 1, so exactly
                                                                            ' ArrAllParaSim.Count trials are checked.
                                                                            ArraySimCount = ArrAllParaSim.Count - 1
                                                                            For i1 = 0 To ArraySimCount
                                                                                If (ParaSimStatusList(i1).ToLower = "completed") Then
                                                                                    Dim limit As Integer
                                                                                    ' id ends as the last completed trial, whose report
                                                                                    ' is opened after the download.
                                                                                    id = i1
                                                                                    limit = fileCount - 1
                                                                                    For j = 0 To limit
                                                                                        If Not (FileNames(j) Is Nothing) Then
                                                                                            Dim firstFile As String
                                                                                            Dim secondFile As String
                                                                                            Dim thirdFile As String


                                                                                            firstFile = FileNames(j).Substring(0, FileNames(j).LastIndexOf("."))
                                                                                            secondFile = FileNames(j).Substring(FileNames(j).LastIndexOf("."), FileNames(j).Length - FileNames(j).LastIndexOf("."))
                                                                                            thirdFile = firstFile & "_" & i1.ToString() & secondFile
                                                                                            If (System.IO.File.Exists(ProjectDir & "\" & BACK & i1.ToString() & "\" & FileNames(j).ToString()) = False) Then
                                                                                                ' Keys and remote names follow the same pattern as
                                                                                                ' before: i1 = 3 and j = 12 give "Report File 3312"
                                                                                                ' and "report_3.html".
                                                                                                FileListArray.Add("Report File " & i1 & i1 & j, thirdFile)
                                                                                            End If
                                                                                        End If
                                                                                    Next
                                                                                ElseIf (ParaSimStatusList(i1).ToLower() = "failed") Then
                                                                                    strFailedTrialNames = strFailedTrialNames & "Trial" & i1.ToString() & ","
                                                                                End If
                                                                            Next
                                                                        ElseIf (Dflag = 1) Then 'RUN SINGLE
                                                                            ' This branch does not assign id for a single run.
                                                                            ' id keeps its default 0, so the report opened later
                                                                            ' is data_center_report0.html.
                                                                            If (ParaSimStatusList(0).ToLower = "completed") Then

                                                                                Dim limit As Integer
                                                                                limit = fileCount - 1
                                                                                For j = 0 To limit
                                                                                    If Not (FileNames(j) Is Nothing) Then
                                                                                        Dim firstFile As String
                                                                                        Dim secondFile As String
                                                                                        Dim thirdFile As String
                                                                                        firstFile = FileNames(j).Substring(0, FileNames(j).LastIndexOf("."))
                                                                                        secondFile = FileNames(j).Substring(FileNames(j).LastIndexOf("."), FileNames(j).Length - FileNames(j).LastIndexOf("."))
                                                                                        thirdFile = firstFile & "_0" & secondFile

                                                                                        If (System.IO.File.Exists(ProjectDir & "\" & BACK & "0\" & FileNames(j).ToString) = False) Then
                                                                                            ' i1 keeps its default 0 here, so the key is "Report
                                                                                            ' File 0" followed by the file index.
                                                                                            FileListArray.Add("Report File " & i1 & j, thirdFile)
                                                                                        End If
                                                                                    End If
                                                                                Next
                                                                            ElseIf (ParaSimStatusList(0).ToLower() = "failed") Then 'NOt requird
                                                                                ' A failed trial 0 is noted as "Trial0".
                                                                                strFailedTrialNames = strFailedTrialNames & "Trial0,"
                                                                            End If

                                                                            'For the Selected Trial ID
                                                                            If (ParaSimStatusList(TrialId).ToLower() = "completed") Then
                                                                                Dim limit As Integer
                                                                                limit = fileCount - 1
                                                                                For j = 0 To limit
                                                                                    If Not (FileNames(j) Is Nothing) Then
                                                                                        Dim firstFile As String
                                                                                        Dim secondFile As String
                                                                                        Dim thirdFile As String
                                                                                        firstFile = FileNames(j).Substring(0, FileNames(j).LastIndexOf("."))
                                                                                        secondFile = FileNames(j).Substring(FileNames(j).LastIndexOf("."), FileNames(j).Length - FileNames(j).LastIndexOf("."))
                                                                                        ' The remote name carries the selected trial number,
                                                                                        ' e.g. TrialId 2 turns "report.html" into
                                                                                        ' "report_2.html".
                                                                                        thirdFile = firstFile & "_" & TrialId.ToString() & secondFile
                                                                                        If (System.IO.File.Exists(ProjectDir & "\" & BACK & TrialId.ToString & "\" & FileNames(j).ToString) = False) Then
                                                                                            FileListArray.Add("Report File " & i1 & j, thirdFile)
                                                                                        End If
                                                                                    End If
                                                                                Next
                                                                            ElseIf (ParaSimStatusList(TrialId).ToLower() = "failed") Then
                                                                                ' The selected trial is appended as a bare number,
                                                                                ' as in the existing-folder branch.
                                                                                strFailedTrialNames = strFailedTrialNames & TrialId.ToString() & ","
                                                                            End If

                                                                        End If

                                                                    End If
                                                                    ' The tile journal is added to the final request
                                                                    ' here too.
                                                                    FileListArray.Add("Tile FILE1", "pp-adaptivetile.jou")
                                                                    session_ID = objRsfLib.Login(userName, userPasswd, strRSFUrl)
                                                                    success = objRsfLib.RetrieveFiles(session_ID, ProjectDir, BACK.Replace(" ", "_"), FileListArray, arrTrials(index))
                                                                    ProgressForm.Close()
                                                                    ProgressForm = New SimProgressForm
                                                                    Me.Cursor = Cursors.Default
                                                                    ' As before, GenrateParaFolders runs on both
                                                                    ' outcomes of the download.
                                                                    If success Then
                                                                        GenrateParaFolders()
                                                                        If (Dflag = 9) Then
                                                                            ' The completion check and the report path are built
                                                                            ' from strFolderName, the project folder under
                                                                            ' SimLoc.
                                                                            SimDataPath = strFolderName
                                                                            If (System.IO.File.Exists(SimDataPath & "\" & BACK & id.ToString() & "\flow_thru_tiles_img.html")) Then
                                                                                opendlg.FileName = SimDataPath & "\data_center_report" & id.ToString() & ".html"
                                                                                If (strFailedTrialNames <> "") Then
                                                                                    ' The trailing comma is removed before the failed
                                                                                    ' trials are listed in the message.
                                                                                    strFailedTrialNames = strFailedTrialNames.Substring(0, (strFailedTrialNames.Length - 1))
                                                                                    MsgBox("CFD Simulation for " & strFailedTrialNames & " has not completed successfully on Remote Simulation Facility. Please contact CoolSim support (help@vendor.example).", MsgBoxStyle.Information, "CoolSim")
                                                                                End If

                                                                                processinfo.FileName = "iexplore"
                                                                                processinfo.Arguments = opendlg.FileName
                                                                                Dim proc3 As System.Diagnostics.Process
                                                                                proc3 = System.Diagnostics.Process.Start(processinfo)
                                                                                ' A launched report sets dis_mode2 to 1 and the
                                                                                ' method returns right after a new Login.
                                                                                ModeModule.dis_mode2 = 1

                                                                                session_ID = objRsfLib.Login(userName, userPasswd, strRSFUrl)
                                                                                Exit Sub
                                                                            Else
                                                                                MsgBox("File download is not complete Please try to download again", MsgBoxStyle.Information, "CoolSim")
                                                                            End If
                                                                        End If
                                                                        If (Dflag = 1) Then
                                                                            SimDataPath = strFolderName
                                                                            ' The same completion check on
                                                                            ' flow_thru_tiles_img.html is done for the
                                                                            ' single-run id.
                                                                            If (System.IO.File.Exists(SimDataPath & "\" & BACK & id.ToString() & "\flow_thru_tiles_img.html")) Then
                                                                                opendlg.FileName = SimDataPath & "\data_center_report" & id.ToString() & ".html"
                                                                                If (strFailedTrialNames <> "") Then
                                                                                    strFailedTrialNames = strFailedTrialNames.Substring(0, (strFailedTrialNames.Length - 1))
                                                                                    MsgBox("CFD Simulation for " & strFailedTrialNames & " has not completed successfully on Remote Simulation Facility. Please contact CoolSim support (help@vendor.example).", MsgBoxStyle.Information, "CoolSim")
                                                                                End If

                                                                                processinfo.FileName = "iexplore"
                                                                                processinfo.Arguments = opendlg.FileName
                                                                                Dim proc3 As System.Diagnostics.Process
                                                                                proc3 = System.Diagnostics.Process.Start(processinfo)
                                                                                ModeModule.dis_mode2 = 1
                                                                                session_ID = objRsfLib.Login(userName, userPasswd, strRSFUrl)
                                                                                Exit Sub
                                                                            Else
                                                                                MsgBox("File download is not complete Please try to download again", MsgBoxStyle.Information, "CoolSim")
                                                                            End If

                                                                        End If
                                                                    Else
                                                                        GenrateParaFolders()
                                                                        ' RetrieveFiles reported failure; the folders are
                                                                        ' generated and the method exits.
                                                                        MsgBox("Files Retrieval Failed.Please try to download again", MsgBoxStyle.Information, "CoolSim")
                                                                        Exit Sub
                                                                    End If
                                                                Else
                                                                    ' Without list_of_files.txt nothing more is
                                                                    ' requested; the progress form is closed and the
                                                                    ' method exits.
                                                                    Me.Cursor = Cursors.Default
                                                                    ProgressForm.Close()
                                                                    ProgressForm = New SimProgressForm
                                                                    GenrateParaFolders()
                                                                    MsgBox("File Retrieval Failed.Please try to download again ", MsgBoxStyle.Information, "CoolSim")
                                                                    Exit Sub
                                                                End If
                                                            End If
                                                        Else
                                                            ' An existing folder with this name is not reused;
                                                            ' after the message the loop continues with the next
                                                            ' project entry.
                                                            MsgBox("The directory " & Chr(34) & BACK & Chr(34) & " already exists at the specified location, please provide some other location", MsgBoxStyle.Information, "CoolSim")
                                                        End If
                                                    Else
                                                        ' Cancelling the folder dialog leaves the method
                                                        ' without downloading.
                                                        Exit Sub
                                                    End If
                                                End If
                                            Else
                                                ' The matching entry has a status other than
                                                ' "Completed", so nothing is fetched for it.
                                                MsgBox("CFD Simulation has not yet completed.", MsgBoxStyle.Information, "CoolSim")
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If

                Else
                    ' Reached when the project folder does not exist or SimName is empty.
                    MsgBox("You have not run the CFD Simulation for this model. Click on Run to start the Simulation.", MsgBoxStyle.Information, "CoolSim")
                End If
            Else
                ' Reached when dis_mode2 is neither 0 nor 1.
                MsgBox("You have not run the CFD Simulation for this model. Click on Run to start the Simulation.", MsgBoxStyle.Information, "CoolSim")
            End If
        Else
            ' With dis_mode1 not 0, dis_mode2 = 2 gives the "not run" message. Any other dis_mode2
            ' value restores the window's minimize and maximize boxes.
            If ModeModule.dis_mode2 = 2 Then
                MsgBox("You have not run the CFD Simulation for this model. Click on Run to start the Simulation.", MsgBoxStyle.Information, "CoolSim")
            Else
                MinimizeBox = True
                MaximizeBox = True
            End If

        End If
    End Sub
End Class
