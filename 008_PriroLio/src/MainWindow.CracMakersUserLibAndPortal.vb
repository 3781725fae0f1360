' Fills the CRAC library picker (cracType) for the selected CRAC from either a built-in
' manufacturer folder or the user library folder, and also handles the parametric-trial view
' selector, a portal menu link and a manual report viewer. The two manufacturer handlers share one
' pattern: they act only while DesignSurface1 has a selected object, rebuild cracType from sorted
' file names, and record the library kind and entry in crackObject(Crac_id). For user libraries,
' ParseUserLib reads each file's header so that only entries whose flow type equals the CRAC's
' FlowType are listed. The manual report viewer checks that the chosen folder matches the current
' simulation name, then opens the report of a completed parametric trial.
Imports System.IO
Imports System.IO.File
Imports System.ComponentModel
Imports System.Security.AccessControl
Imports System.Math
Imports Microsoft.Win32
Imports System.Management.Instrumentation
Imports PriroLio.GraphicObjects
Imports PriroLio.PsychrometricChart
Imports PriroLio.ImportExport
Imports Welvoro.CoolSim
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Index 0 lists the built-in Apc library and index 1 lists the user library; any other index
    ''' does nothing.
    ''' </summary>
    Private Sub cmbCrackManfForFF_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbCrackManfForFF.SelectedIndexChanged
        If Not DesignSurface1.SelectedObject Is Nothing Then
            Select Case cmbCrackManfForFF.SelectedIndex
                Case 0 'Apc
                    enableInputsforCRAC(False)
                    ' The delete button stays off for built-in entries; only the user-defined
                    ' branch turns it back on once the list is built.
                    cracDeletefromLib.Enabled = False
                    Dim path As String
                    Dim CrackLibFiles() As String
                    Dim j As Integer = 0
                    Dim Configurations As String
                    Configurations = findDir()
                    path = Configurations & "\CoolSim_Files\CoolSim_Lib\CRAC_Lib\Apc\"
                    If Directory.Exists(path) Then
                        CrackLibFiles = Directory.GetFiles(path)
                        ' Every path shares the same folder prefix, so sorting full paths orders
                        ' the entries by file name.
                        Array.Sort(CrackLibFiles)
                        cracType.Items.Clear()
                        For j = 0 To CrackLibFiles.Length - 1
                            ' This strips the folder, then the extension after the last dot,
                            ' e.g. "...\Apc\Unit5.jou" becomes "Unit5".
                            CrackLibFiles(j) = CrackLibFiles(j).Remove(0, CrackLibFiles(j).LastIndexOf("\") + 1)
                            CrackLibFiles(j) = System.IO.Path.GetFileNameWithoutExtension(CrackLibFiles(j))
                            cracType.Items.Add(CrackLibFiles(j))

                        Next
                    End If
                    ' After the list is filled, the first entry is selected and its text becomes
                    ' the CRAC's library name.
                    crackObject(Crac_id).cracLibType = "Apc"
                    cracType.SelectedIndex = 0
                    crackObject(Crac_id).cracLib = cracType.SelectedItem


                Case 1 'user Define
                    Dim path As String
                    Dim CrackLibFiles() As String
                    Dim fileType As Integer
                    Dim Configurations As String
                    Dim j As Integer = 0
                    Configurations = findDir()
                    ' User libraries are read from the user's working directory, not from the
                    ' install directory returned by findDir.
                    path = getUserWorkingDir() & "\CoolSim_Files\User_Lib\CRAC_Lib\"
                    If Directory.Exists(path) Then
                        CrackLibFiles = Directory.GetFiles(path)
                        Array.Sort(CrackLibFiles)
                        cracType.Items.Clear()

                        ' "New" is always item 0, so whenever the folder exists the list is never
                        ' empty and the block below always runs.
                        cracType.Items.Add("New")

                        For j = 0 To CrackLibFiles.Length - 1
                            ' ParseUserLib returns 0 for files older than header version 1.1, for
                            ' "New-Lib.jou" and for unreadable files, so those are listed only
                            ' when FlowType is 0.
                            fileType = ParseUserLib(CrackLibFiles(j), crackObject(Crac_id).FlowType)
                            CrackLibFiles(j) = CrackLibFiles(j).Remove(0, CrackLibFiles(j).LastIndexOf("\") + 1)
                            CrackLibFiles(j) = System.IO.Path.GetFileNameWithoutExtension(CrackLibFiles(j))

                            ' The "New-Lib" template is left out because "New" already stands for
                            ' it.
                            If (CrackLibFiles(j) <> "New-Lib") And fileType = crackObject(Crac_id).FlowType Then
                                cracType.Items.Add(CrackLibFiles(j))
                            End If

                        Next

                        If cracType.Items.Count > 0 Then
                            ' The selection is cleared while the index changes and then restored.
                            ' Any handler that returns when SelectedObject is Nothing, as both
                            ' handlers in this file do, therefore treats that change as unrelated
                            ' to an object.
                            Dim OldSelection As GraphicObject = DesignSurface1.SelectedObject
                            DesignSurface1.SelectedObject = Nothing
                            cracType.SelectedIndex = 0
                            DesignSurface1.SelectedObject = OldSelection
                            cracDeletefromLib.Enabled = True
                            crackObject(Crac_id).cracLibType = "User Defined"
                            ' This matches item 0, which was just selected.
                            crackObject(Crac_id).cracLib = "New"
                            ' Calls the update handler directly, passing on this event's sender
                            ' and arguments, so the new library choice is applied at once.
                            updateBttn_Click(sender, e)
                        End If
                    End If
                    ' Only the user-defined branch reapplies the duct geometry state: Ductflag 1
                    ' disables the geometry inputs, and any other value enables them.
                    If crackObject(Crac_id).Ductflag = 1 Then
                        DesableCracGeoForDuct()
                    Else
                        EnableCracGeoForDuct()
                    End If

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Top-flow counterpart of the handler above, with the same steps, except that index 0 reads
    ''' the TopFlow_Liebert folder.
    ''' </summary>
    Private Sub cmbCracManfForTF_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbCracManfForTF.SelectedIndexChanged
        ' Exceptions here are reported to the user. A failure partway leaves cracType only partly filled.
        Try
            If Not DesignSurface1.SelectedObject Is Nothing Then

                Select Case cmbCracManfForTF.SelectedIndex


                    Case 0 'Liebert


                        enableInputsforCRAC(False)
                        cracDeletefromLib.Enabled = False
                        Dim path As String
                        Dim CrackLibFiles() As String
                        Dim j As Integer = 0
                        Dim Configurations As String
                        Configurations = findDir()
                        ' This path has no trailing backslash, which makes no difference to
                        ' Directory.GetFiles.
                        path = Configurations & "\CoolSim_Files\CoolSim_Lib\CRAC_Lib\TopFlow_Liebert"
                        If Directory.Exists(path) Then
                            CrackLibFiles = Directory.GetFiles(path)
                            Array.Sort(CrackLibFiles)
                            cracType.Items.Clear()
                            For j = 0 To CrackLibFiles.Length - 1
                                CrackLibFiles(j) = CrackLibFiles(j).Remove(0, CrackLibFiles(j).LastIndexOf("\") + 1)
                                CrackLibFiles(j) = System.IO.Path.GetFileNameWithoutExtension(CrackLibFiles(j))
                                cracType.Items.Add(CrackLibFiles(j))
                            Next
                        End If
                        crackObject(Crac_id).cracLibType = "Liebert"
                        cracType.SelectedIndex = 0
                        crackObject(Crac_id).cracLib = cracType.SelectedItem


                    Case 1 'user Define



                        Dim path As String
                        Dim CrackLibFiles() As String
                        Dim fileType As Integer
                        Dim Configurations As String
                        Dim j As Integer = 0
                        Configurations = findDir()
                        path = getUserWorkingDir() & "\CoolSim_Files\User_Lib\CRAC_Lib\"
                        If Directory.Exists(path) Then
                            CrackLibFiles = Directory.GetFiles(path)
                            Array.Sort(CrackLibFiles)


                            cracType.Items.Clear()
                            cracType.Items.Add("New")


                            For j = 0 To CrackLibFiles.Length - 1

                                ' Filters user libraries by the flow type in their headers, just
                                ' as the other flow handler does.
                                fileType = ParseUserLib(CrackLibFiles(j), crackObject(Crac_id).FlowType)
                                CrackLibFiles(j) = CrackLibFiles(j).Remove(0, CrackLibFiles(j).LastIndexOf("\") + 1)
                                CrackLibFiles(j) = System.IO.Path.GetFileNameWithoutExtension(CrackLibFiles(j))
                                If (CrackLibFiles(j) <> "New-Lib") And fileType = crackObject(Crac_id).FlowType Then
                                    cracType.Items.Add(CrackLibFiles(j))
                                End If

                            Next

                            If cracType.Items.Count > 0 Then
                                Dim OldSelection As GraphicObject = DesignSurface1.SelectedObject
                                DesignSurface1.SelectedObject = Nothing
                                cracType.SelectedIndex = 0
                                DesignSurface1.SelectedObject = OldSelection
                                cracDeletefromLib.Enabled = True
                                crackObject(Crac_id).cracLibType = "User Defined"
                                crackObject(Crac_id).cracLib = "New"
                                updateBttn_Click(sender, e)
                            End If

                        End If
                        If crackObject(Crac_id).Ductflag = 1 Then
                            DesableCracGeoForDuct()
                        Else
                            EnableCracGeoForDuct()
                        End If

                End Select
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "CoolSim")
        End Try

    End Sub

    Public Function ParseUserLib(ByVal libpath As String, ByVal CracType As Integer) As Integer
        Dim fileType As Integer
        Dim StreamReader As IO.StreamReader
        Try
            Dim LibName As String = libpath.Remove(0, libpath.LastIndexOf("\") + 1)
            ' The template file is not opened, and the default of 0 is returned.
            If LibName <> "New-Lib.jou" Then
                Dim code As String = libpath
                StreamReader = New System.IO.StreamReader(code)
                Dim vReadText As String
                Dim i As Integer = 0
                For i = 0 To 7
                    vReadText = StreamReader.ReadLine()
                Next

                'Reading Version Number
                Dim Libversion As Double = StreamReader.ReadLine

                Dim version As Double
                ' The Double version is compared with string literals through VB's implicit
                ' conversion. Any value other than 1.006, 1.0052 or 1.1 is handled as 1.005, which
                ' has no extra header line.
                If Libversion <> "1.006" And Libversion <> "1.0052" And Libversion <> "1.1" Then
                    version = 1.005
                ElseIf Libversion = "1.1" Then
                    version = 1.1
                    ' Versions 1.1, 1.006 and 1.0052 have one more header line after the version,
                    ' which is skipped here.
                    vReadText = StreamReader.ReadLine
                Else
                    version = 1.006
                    vReadText = StreamReader.ReadLine
                End If

                vReadText = StreamReader.ReadLine
                vReadText = StreamReader.ReadLine

                If version = 1.1 Then
                    ' A missing line (end of file) reads as Nothing and converts to 0.
                    fileType = StreamReader.ReadLine()
                    vReadText = StreamReader.ReadLine
                Else
                    fileType = 0

                End If

                StreamReader.Close()
                StreamReader.Dispose()
            End If
            ' If an exception is thrown, control leaves through the Catch without a Return, so the
            ' function gives the Integer default of 0.
            Return fileType
        Catch ex As Exception
            ' The reader is Nothing when the failure happens before it is opened, for example when
            ' the file cannot be found.
            If StreamReader IsNot Nothing Then
                StreamReader.Close()
                StreamReader.Dispose()
            End If
        End Try
    End Function

    Private Sub btnDuct_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDuct.MouseHover

    End Sub


    Private Sub cmbParaSimForCV_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbParaSimForCV.SelectedIndexChanged
        Try
            If cmbParaSimForCV.SelectedIndex <> -1 Then

                ' Drops the first five characters of the item text and parses the rest, so an item
                ' "Trial3" gives trial 3. A text that does not parse is ignored without notice by
                ' the empty Catch.
                Dim trialText As String = cmbParaSimForCV.SelectedItem.ToString.Substring(5, cmbParaSimForCV.SelectedItem.ToString.Length - 5)
                Dim Trial As Integer = CInt(trialText)
                DisplayCoolViewForParametric(Trial)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub MenuItem36_Click(sender As Object, e As EventArgs) Handles MenuItem36.Click
        Try
            ' Opens a fixed portal address with the desktop's default handler; any failure is
            ' ignored.
            Welvoro.Comm.Utils.FileUtilities.OpenWithDesktop("http://www.vendor.example/Home/tabid/36/ctl/Login/Default.aspx?returnurl=%2fDefault.aspx%3fTabId%3d36")
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Lets the user point at a downloaded simulation folder, prepares the parametric folders,
    ''' reports failed trials and opens the report of the last completed trial.
    ''' </summary>
    Private Sub MenuViewRPTManually_Click(sender As Object, e As EventArgs) Handles MenuViewRPTManually.Click
        Try
            Dim dialog As New FolderBrowserDialog
            dialog.Description = "Select Unzipped Simulation Folder"
            dialog.ShowNewFolderButton = False
            ' The dialog result is not checked; a cancelled dialog leaves SelectedPath empty, so
            ' nothing further happens.
            dialog.ShowDialog()
            Dim message As String = ""
            Dim CompleteTrailNo As Integer
            If dialog.SelectedPath.ToString <> "" Then
                ' Takes the last path segment: for "D:\runs\DC1" this gives "DC1", which must
                ' equal the current simulation name.
                Dim incorrect_folder As String = dialog.SelectedPath.ToString.Substring(dialog.SelectedPath.ToString.LastIndexOf("\") + 1, dialog.SelectedPath.ToString.Length - dialog.SelectedPath.ToString.LastIndexOf("\") - 1)
                If incorrect_folder = SimUserModule.SimName Then
                    GenrateParaFoldersForManualRPTView(dialog.SelectedPath)
                    Dim SimLocation As String = SimUserModule.SimLoc & "\" & SimUserModule.SimName
                    Dim ParaNewSimPathStart As New ProcessStartInfo
                    Dim ReportBrows As New OpenFileDialog
                    ReportBrows.AddExtension = True
                    ReportBrows.CheckPathExists = True
                    ReportBrows.Filter = "Report File(data_center_report.html)|data_center_report.html"
                    ReportBrows.DefaultExt = "html"
                    Dim ParaStatus(ArrAllParaSim.Count + 1) As String
                    Dim TrailNo As Integer
                    ' The array sized above is replaced by the one CheckParaSimStatus returns.
                    ParaStatus = CheckParaSimStatus()
                    ' The loop runs from 0 through Count inclusive, so it reads Count + 1
                    ' statuses. CompleteTrailNo ends up as the highest completed index, or stays 0
                    ' when no trial completed.
                    For i = 0 To ArrAllParaSim.Count
                        If ParaStatus(i).ToLower = "completed" Then
                            CompleteTrailNo = i
                        ElseIf ParaStatus(i).ToLower = "failed" Then
                            ' Builds a list such as "Trial1","Trial4", with a trailing comma that
                            ' is trimmed before the message is shown.
                            message = message & """Trial" & i.ToString & ""","
                        End If
                    Next

                    ' A trial counts as downloaded when its image page exists. With SimName "DC"
                    ' and trial 2, the check is SimLoc\DC\DC2\flow_thru_tiles_img.html.
                    If File.Exists(SimLocation & "\" & SimUserModule.SimName & CompleteTrailNo.ToString & "\" & "flow_thru_tiles_img.html") Then

                        If message <> "" Then
                            message = message.Substring(0, message.Length - 1)
                            MsgBox("CFD Simulation for " & message & " has not completed successfully on Remote Simulation Facility. Please contact CoolSim support (support@vendor.example).", vbInformation + vbOKOnly, "CoolSim")
                        End If
                        ' The report for trial n is data_center_report<n>.html in the simulation
                        ' folder itself, not in the trial's subfolder.
                        ReportBrows.FileName = SimLocation & "\data_center_report" & CompleteTrailNo.ToString & ".html"
                        ' The report is opened by starting Internet Explorer with the file path as
                        ' its argument; the dialog object only holds the name.
                        ParaNewSimPathStart.FileName = "iexplore"
                        ParaNewSimPathStart.Arguments = ReportBrows.FileName
                        Dim process As Process = Process.Start(ParaNewSimPathStart)
                        ' The display mode flag is set only after the browser has been launched.
                        ModeModule.dis_mode2 = 1

                    Else
                        MsgBox("File download is not complete Please try to download again", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "CoolSim")
                    End If
                Else
                    MsgBox("Report files not found, Please select proper report folder", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Coolsim")
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
