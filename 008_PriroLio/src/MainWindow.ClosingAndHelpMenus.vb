' Handles shutdown of the main form, the help and about menus, toolbar icon shortcuts, the
' adjacent-room settings, and switching the display to the results view for one run of a
' parametric study. On close, a save prompt decides the path: Yes saves first, No skips saving,
' and both then restore the screen resolution, delete the scratch folder, end the tracked external
' process, clean the export folder and end the application's own process.
' DisplayCoolViewForParametric needs ModeModule.dis_mode1 at 0 and a run folder that holds
' rack-flux.jou. It then resets every show flag and menu check, swaps DesignSurface1 for
' DesignSurface2, fills the trial selector once, and reloads each object type's data. It keeps the
' postObj list in step with the room's features, so object types the room lacks never appear. Its
' results are carried in the form-wide flags pan and plot_mode and in ModeModule.dis_mode2, which
' other handlers read.
#Region " Option Statements "

Option Explicit On
Option Strict On

#End Region

#Region " Imports "

Imports System.IO
Imports PriroLio.PriroLioAnalysis
Imports PriroLio.GraphicsSurface
Imports System.ComponentModel
Imports System.Math
Imports System.Threading
Imports System.Linq

#End Region

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

#Region " Code Added for RSF "

    'Saving the Model and closing the windows process and folders after closing the Coolsim Software
    Dim expdir As String
    ''' <summary>
    ''' Id of the external process to end on close, with -1 meaning none; every closing path that
    ''' reaches the cleanup leaves it at -1, whether the kill worked, the process had already exited
    ''' or the lookup failed.
    ''' </summary>
    Dim airId As Int32 'for id'ing the airpak process

    ''' <summary>
    ''' Shows the save prompt modally and reads its DialogResult afterwards; Yes, No and Cancel each
    ''' have their own branch, and any other result leaves e.Cancel untouched so the form closes
    ''' without the cleanup.
    ''' </summary>
    Private Sub Form1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim SaveModelForm As New SaveModelForm

        SaveModelForm.ShowDialog()
        If SaveModelForm.DialogResult = DialogResult.Yes Then
            ' The save handler gets the CancelEventArgs as its EventArgs; afterwards fname is
            ' checked to learn whether a file name was actually chosen.
            saveMenu_Click(sender, e)
            If fname Is Nothing Then 'if model has not been saved
                ' Dismissing the save dialog leaves fname at Nothing, so the close is cancelled
                ' rather than losing an unsaved model.
                e.Cancel = True
            Else
                e.Cancel = False
                'Closing the windows process and resetting the resolution to its original form after closing the Coolsim Software
                If org_res_wid <> Screen.PrimaryScreen.Bounds.Width Or org_res_ht <> Screen.PrimaryScreen.Bounds.Height Then
                    ' Restores the resolution recorded in org_res_wid and org_res_ht, with 32 as
                    ' the colour depth argument, and only when the current primary screen differs
                    ' in width or height.
                    SetResolution(CInt(org_res_wid), CInt(org_res_ht), 32)
                End If
                If System.IO.Directory.Exists(scratch_dir) = True Then
                    ' The True argument deletes the scratch folder recursively, including every
                    ' file and subfolder inside it.
                    System.IO.Directory.Delete(scratch_dir, True)
                End If
                'Closing the airpak windows process
                If Not airId = -1 Then
                    ' GetProcessById throws when no process with that id is running, so the Catch
                    ' treats any failure as the process being already gone.
                    Try
                        Dim p As Process = Diagnostics.Process.GetProcessById(airId)
                        If p.HasExited = True Then
                            airId = -1
                        Else
                            p.Kill()
                            p.Dispose()
                            airId = -1
                            ' Process.Kill returns without waiting for the process to exit, so
                            ' this one-second pause comes before the export-folder deletions
                            ' below.
                            Threading.Thread.Sleep(1000)
                        End If
                    Catch ex As Exception
                        airId = -1
                    End Try
                End If
                If System.IO.Directory.Exists(expdir) Then
                    Dim fInfo As String() = System.IO.Directory.GetFiles(expdir)
                    ' With more than four files only these four named files are removed and the
                    ' rest stay (for example, 6 files leave 2); with four or fewer the whole
                    ' folder is deleted.
                    If fInfo.Length > 4 Then
                        System.IO.File.Delete(expdir + "\model")
                        System.IO.File.Delete(expdir + "\problem")
                        System.IO.File.Delete(expdir + "\messages.log")
                        System.IO.File.Delete(expdir + "\socket_number")
                    Else
                        System.IO.Directory.Delete(expdir, True)
                    End If
                End If
                Dim proc As Diagnostics.Process
                proc = diagnostics.process.getcurrentprocess()
                ' Ending the application's own process stops everything at once, so the close does
                ' not go on through the normal form shutdown.
                proc.Kill()
                MyBase.Dispose()
            End If
        End If

        ' Leaving without saving runs the same cleanup as the saved path, but with no check on
        ' fname.
        If SaveModelForm.DialogResult = DialogResult.No Then
            e.Cancel = False
            'Closing the windows process and resetting the resolution to its original form after closing the Coolsim Software
            If org_res_wid <> Screen.PrimaryScreen.Bounds.Width Or org_res_ht <> Screen.PrimaryScreen.Bounds.Height Then
                SetResolution(CInt(org_res_wid), CInt(org_res_ht), 32)
            End If
            If System.IO.Directory.Exists(scratch_dir) = True Then
                System.IO.Directory.Delete(scratch_dir, True)
            End If
            'Closing the airpak windows process
            If Not airId = -1 Then
                Try
                    Dim p As Process = Diagnostics.Process.GetProcessById(airId)
                    If p.HasExited = True Then
                        airId = -1
                    Else
                        p.Kill()
                        p.Dispose()
                        airId = -1
                        Threading.Thread.Sleep(1000)
                    End If
                Catch ex As Exception
                    airId = -1
                End Try
            End If
            If System.IO.Directory.Exists(expdir) Then
                Dim fInfo As String() = System.IO.Directory.GetFiles(expdir)
                If fInfo.Length > 4 Then
                    System.IO.File.Delete(expdir + "\model")
                    System.IO.File.Delete(expdir + "\problem")
                    System.IO.File.Delete(expdir + "\messages.log")
                    System.IO.File.Delete(expdir + "\socket_number")
                Else
                    System.IO.Directory.Delete(expdir, True)
                End If
            End If
            Dim proc As Diagnostics.Process
            proc = diagnostics.process.getcurrentprocess()
            proc.Kill()
            MyBase.Dispose()
        End If

        ' Cancel keeps the application open and skips all cleanup; closing the prompt with its
        ' title-bar button also gives Cancel.
        If SaveModelForm.DialogResult = DialogResult.Cancel Then
            e.Cancel = True
        End If
    End Sub

#End Region

#Region "VARIABLES"

#Region " Declare Instances "

    ''' <summary>
    ''' Visibility flags for each object type in the results view; DisplayCoolViewForParametric sets
    ''' them to 1 and passes them to roomUpdate_new.
    ''' </summary>
    Dim show1CRAC, show1Duct, show1Rack, show1Tile, show1Baffle, show1Block, show1Cable, Show1Grill, show1Room, show1Plenum, show1XDV, show1XDO, show1DIFF As Integer

    'cableobjectvariables

    'SupCoolVariables

    Dim org_res_wid, org_res_ht As Single

    ''' <summary>
    ''' Reset to 0 each time the parametric results view is entered.
    ''' </summary>
    Dim mincfm_cable, maxcfm_cable As Double

#End Region

#Region " Other Windows Objects "

    ''' <summary>
    ''' Toolbar icons forward to the matching menu handlers, so both entry points share one code
    ''' path.
    ''' </summary>
    Private Sub runIcon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles runIcon.Click
        runModel_Click(sender, e)
    End Sub

    Private Sub statIcon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles statIcon.Click
        viewStatBttn_Click_1(sender, e)
    End Sub

    ''' <summary>
    ''' Offers a run picker only when a parametric study is active and has entries; otherwise it
    ''' falls back to the single-model report.
    ''' </summary>
    Private Sub showIcon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles showIcon.Click
        Try
            If ParaSimFlag = 1 And ArrAllParaSim.Count > 0 Then
                Dim db As New DownloadRPTForm
                db.Main = Me
                db.rbtAll.Checked = True

                If db.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Dim selPS As Integer = 0, selRun As Integer = 0

                    If db.rbtAll.Checked Then
                        ' selPS 9 requests every run and 1 a single run; selRun is the combo index
                        ' plus one (index 2 gives run 3) and stays 0 when nothing is selected.
                        selPS = 9
                    Else
                        selPS = 1
                        If db.cmbRun.SelectedIndex <> -1 Then
                            selRun = db.cmbRun.SelectedIndex + 1
                        End If
                    End If

                    ' The parametric folders are created before the report is built from them.
                    CreateParaFolders()
                    showReportForParametric(selPS, selRun)
                End If
            Else
                showReport_Click(sender, e)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "CoolSim")
        End Try
    End Sub
    ''' <summary>
    ''' Any exception, such as a missing guide file, ends the handler without a message.
    ''' </summary>
    Private Sub quickRef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles quickRef.Click
        Try
            ' The guide ships beside the program and opens in the desktop's PDF viewer.
            Welvoro.Comm.Utils.FileUtilities.OpenWithDesktop(IO.Path.Combine(AppDir, "QuickReference.pdf"))
        Catch
            Exit Sub
        End Try
    End Sub
    Private Sub usersGuide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles usersGuide.Click
        Try
            ' Same pattern as the quick reference: the user's guide is opened beside the program
            ' and failures are silently ignored.
            Welvoro.Comm.Utils.FileUtilities.OpenWithDesktop(IO.Path.Combine(AppDir, "User'sGuide.pdf"))
        Catch
            Exit Sub
        End Try
    End Sub

    Private Sub Contact_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Contact.Click
        Dim contactform As New ContactInfoForm
        contactform.ShowDialog()
    End Sub
    Private Sub about_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles about.Click
        Dim formabout As New AboutForm
        formabout.ShowDialog()
    End Sub

#End Region

#End Region

    ''' <summary>
    ''' The four values are copied only when the dialog returns OK; the unit fields store the
    ''' selected index of each unit list, not its text.
    ''' </summary>
    Private Sub adRoom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles adRoom.Click
        Dim AdjacentRoomsForm As New AdjacentRoomsForm
        If AdjacentRoomsForm.ShowDialog = Windows.Forms.DialogResult.OK Then
            AdroomTemp = CDbl(AdjacentRoomsForm.addRoomTemp.Text)
            AdroomTempUnit = AdjacentRoomsForm.addRoomUnit.SelectedIndex
            WallRes = CDbl(AdjacentRoomsForm.wallRes.Text)
            wallResUnit = AdjacentRoomsForm.wallResUnit.SelectedIndex
        End If
    End Sub

#Region " Display "

#Region " Display Modes "

    ''' <summary>
    ''' Has no Handles clause, so it runs only when wired up elsewhere; outside plot mode it only
    ''' asks the user to switch modes.
    ''' </summary>
    Private Sub plotData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If plot_mode = True Then
        Else
            MsgBox("Select the mode as Plot mode.", MsgBoxStyle.Information, "CoolSim")

        End If
    End Sub

#End Region

#End Region

#Region "Coolview in parametric analysis"

    ''' <summary>
    ''' RunID picks the run folder SimLoc\SimName\SimName followed by the id, so SimName "A" with
    ''' RunID 2 gives ...\A\A2; any failed check clears pan and plot_mode and returns.
    ''' </summary>
    Private Sub DisplayCoolViewForParametric(ByVal RunID As Integer)

        If ModeModule.dis_mode1 = 0 Then 'For the plot mode and picture mode check...if the mode is set as plot mode do ths work
            Dim info As New ProcessStartInfo
            Dim opf As New OpenFileDialog
            Dim CFDirectory As String

            mincfm_cable = 0
            maxcfm_cable = 0

            ' dis_mode2 at 0 or 1 goes ahead; any other value falls to the message below without
            ' touching the surfaces.
            If ModeModule.dis_mode2 = 0 Or ModeModule.dis_mode2 = 1 Then

                pan = True 'To let the pageup and pagedown buttons know that the report has been plotted and it is okay to procedwith further pages.
                labelCrac.Visible = False
                Me.DesignSurface2.DeleteAllObjects()
                plot_mode = True 'Setting the plot mode flag as Global variable 
                opf.AddExtension = True
                opf.CheckPathExists = True
                opf.Filter = "Report File(data_center_report.html)|data_center_report0.html"
                opf.DefaultExt = "html"
                CFDirectory = SimLoc + "\" + SimName + "\" + SimName + RunID.ToString

                ' Both the run folder and a non-empty SimName are needed before the results view
                ' is prepared.
                If Directory.Exists(CFDirectory) And SimName <> "" Then 'This is saving the path of the CF Simulation files that we have kept.
                    opf.InitialDirectory = SimLoc + "\" + SimName
                Else
                    MsgBox("You have not run the CFD Simulation for this model. Click on Run to start the Simulation.")
                    pan = False
                    plot_mode = False
                    Exit Sub
                End If
            Else
                MsgBox("You have not run the CFD Simulation for this model. Click on Run to start the Simulation.")
                pan = False
                plot_mode = False
                Exit Sub
            End If

            ' The presence of rack-flux.jou in the run folder is used as the sign that this run
            ' produced results; without it the flags are cleared silently.
            If File.Exists(CFDirectory + "\rack-flux.jou") Then
                'Setting all the flags to 1...this way , when next time user clicks any display parameter in post processsing it willl display that particular Objects all flags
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

                'Setting the Menu interface also to reflect the current state of the object
                onCRAC.Checked = True
                offCRAC.Checked = False

                showRack.Checked = True : hideRack.Checked = False
                showTile.Checked = True : hideTile.Checked = False
                showBlock.Checked = True : hideBlock.Checked = False
                showCable.Checked = True : hideCable.Checked = False
                showBaffle.Checked = True : hideBaffle.Checked = False
                showGrill.Checked = True : hideGrill.Checked = False
                showRoom.Checked = True : hideRoom.Checked = False
                showPlenum.Checked = True : hidePlenum.Checked = False
                showRow1.Checked = True : hideRow1.Checked = False
                showColumn1.Checked = True : hideColumn1.Checked = False

                ' The resolution is set before roomUpdate_new redraws the room with every object
                ' type visible, using -1 as the first argument.
                Call SetWindowResolutionForCoolView()
                Call roomUpdate_new(-1, show1CRAC, show1Rack, show1Tile, show1Baffle, show1Block, show1Cable, Show1Grill, show1XDV, show1XDO, show1DIFF, show1Duct)
                Me.DesignSurface1.Pan = True
                editPanel.Visible = False
                DesignSurface1.SelectedObject = Nothing

                postPanel.Visible = True

                ' DesignSurface2, emptied at the start of this method, becomes the visible results
                ' surface while the editing surface is hidden.
                Me.DesignSurface1.Visible = False
                Me.DesignSurface2.Visible = True

                ' Added on 28th Nov, 2014
                If ArrAllParaSim.Count > 0 Then
                    lblParaSim.Visible = True
                    cmbParaSimForCV.Visible = True

                    ' The trial list is filled only while empty, so later calls keep the existing
                    ' items and the user's current selection.
                    If cmbParaSimForCV.Items.Count = 0 Then
                        cmbParaSimForCV.Items.Clear()
                        Dim status() As String = CheckParaSimStatus()
                        Dim Cfdir As String
                        Dim indexToDefault As Integer

                        Cfdir = SimLoc + "\" + SimName + "\" + SimName + "0"
                        ' status(0) belongs to Trial0 and status(i + 1) to parametric run i; a
                        ' trial is listed only when completed and its rack-flux.jou exists.
                        If status(0).ToLower = "completed" And File.Exists(Cfdir + "\rack-flux.jou") Then
                            cmbParaSimForCV.Items.Add("Trial0")
                            indexToDefault = 0
                        End If

                        For i As Integer = 0 To ArrAllParaSim.Count - 1
                            Cfdir = SimLoc + "\" + SimName + "\" + SimName + (i + 1).ToString
                            If status(i + 1).ToLower = "completed" And File.Exists(Cfdir + "\rack-flux.jou") Then
                                cmbParaSimForCV.Items.Add("Trial" + (i + 1).ToString)
                                indexToDefault = (i + 1)
                            End If
                        Next

                        ' indexToDefault ends as the highest listed trial: with Trial0 and Trial2
                        ' completed the list holds both and Trial2 is selected; with none listed
                        ' nothing is selected.
                        If cmbParaSimForCV.Items.Count > 0 Then
                            Dim prev As String = "Trial" + indexToDefault.ToString
                            cmbParaSimForCV.SelectedItem = prev
                        End If
                    End If

                    lblParaSim.Visible = True
                    cmbParaSimForCV.Visible = True
                Else
                    lblParaSim.Visible = False
                    cmbParaSimForCV.Visible = False
                End If
                ' End of Addition

                ModeModule.dis_mode2 = 1

                ' dis_mode2 has just been set to 1, then the object data is read again for the
                ' results labels; the cooling unit data comes first.
                readCracData() 'read the crac data again to get the updated and with labels and cfm etc.

                btnDuct.Enabled = False   'Code added on 12_04_2012
                readRackData() 'read the Rack data again to get the updated and with labels and cfm etc.
                ' Each postObj entry is added or removed to match the room; the Contains checks
                ' stop duplicates when this method runs again.
                If objRoom.RaisedFloor = True Then
                    readTileData()
                    'Code added on  07_04_2012
                    If postObj.Items.Contains("VENT TILES") = False Then
                        postObj.Items.Add("VENT TILES")
                    End If
                    'Code added on  07_04_2012
                Else
                    'Code added on  07_04_2012
                    If postObj.Items.Contains("VENT TILES") = True Then
                        postObj.Items.Remove("VENT TILES")
                    End If
                    'Code added on  07_04_2012
                End If

                ' DUCT is listed only for rooms without a raised floor that have at least one duct
                ' entry; every other case removes it.
                If objRoom.RaisedFloor = False And ArrAllDuctInfo.Count > 0 Then 'Condition added on 11 Nov, 2013 so that duct option is added to postObj only when list's count is > 0
                    'Code added on  07_05_2012
                    If postObj.Items.Contains("DUCT") = False Then
                        postObj.Items.Add("DUCT")
                    End If
                    'Code added on  07_05_2012
                Else
                    'Code added on  07_05_2012
                    If postObj.Items.Contains("DUCT") = True Then
                        postObj.Items.Remove("DUCT")
                    End If
                    'Code added on  07_05_2012
                End If

                ' GRILL data and its list entry exist only when the room has a return plenum.
                If objRoom.Retplenum = True Then
                    readGrillData()
                    'Code added on  07_04_2012
                    If postObj.Items.Contains("GRILL") = False Then
                        postObj.Items.Add("GRILL")
                    End If
                    'Code added on  07_04_2012
                Else
                    'Code added on  07_04_2012
                    If postObj.Items.Contains("GRILL") = True Then
                        postObj.Items.Remove("GRILL")
                    End If
                    'Code added on  07_04_2012
                End If

                If objRoom.RaisedFloor = True Then
                    Dim i As Integer
                    ' readcable_cutoutData runs once for every flagged cutout, not once in total.
                    For i = 0 To cable_count - 1
                        ' Only flagged cutouts count, and the Contains check keeps a single CABLE
                        ' CUTOUT entry however many are flagged.
                        If (cableObject(i).flag = True) Then
                            'Code added on  07_04_2012
                            If postObj.Items.Contains("CABLE CUTOUT") = False Then
                                postObj.Items.Add("CABLE CUTOUT")
                            End If
                            readcable_cutoutData()
                            'Code added on  07_04_2012
                        End If
                    Next
                Else
                    'Code added on  07_04_2012
                    If postObj.Items.Contains("CABLE CUTOUT") = True Then
                        postObj.Items.Remove("CABLE CUTOUT")
                    End If
                    'Code added on  07_04_2012
                End If


                ' Walks indices 0 through SupCool_count inclusive, counting flagged units by make,
                ' with any make other than XDV or XDO counted as diff; the counters are added to,
                ' not reset here, and below only whether each is above zero is used.
                If supcoolOn = True Then
                    Dim i As Integer
                    For i = 0 To SupCool_count
                        If (SupCoolobject(i).flag) Then
                            If SupCoolobject(i).make = SupCoolList.XDV Then
                                xdv_count = xdv_count + 1

                            Else
                                If SupCoolobject(i).make = SupCoolList.XDO Then
                                    xdo_count = xdo_count + 1
                                Else
                                    diff_count = diff_count + 1
                                End If
                            End If
                        End If
                    Next i

                    If xdv_count > 0 Then
                        readXDVData()
                        'Code added on  07_04_2012
                        If postObj.Items.Contains("XDV") = False Then
                            postObj.Items.Add("XDV")
                        End If
                        'Code added on  07_04_2012
                    Else
                        'Code added on  07_04_2012
                        If postObj.Items.Contains("XDV") = True Then
                            postObj.Items.Remove("XDV")
                        End If
                        'Code added on  07_04_2012
                    End If


                    If xdo_count > 0 Then
                        readxdoData()
                        'Code added on  07_04_2012
                        If postObj.Items.Contains("XDO") = False Then
                            postObj.Items.Add("XDO")
                        End If
                        'Code added on  07_04_2012
                    Else
                        'Code added on  07_04_2012
                        If postObj.Items.Contains("XDO") = True Then
                            postObj.Items.Remove("XDO")
                        End If
                        'Code added on  07_04_2012
                    End If


                    If diff_count > 0 Then
                        readdiffData()
                        'Code added on  07_04_2012
                        If postObj.Items.Contains("DIFF") = False Then
                            postObj.Items.Add("DIFF")
                        End If
                        'Code added on  07_04_2012
                    Else
                        'Code added on  07_04_2012
                        If postObj.Items.Contains("DIFF") = True Then
                            postObj.Items.Remove("DIFF")
                        End If
                        'Code added on  07_04_2012
                    End If
                End If

                ' Selects the first object type in postObj once the list has been brought up to
                ' date.
                postObj.SelectedIndex = 0
            Else
                pan = False
                plot_mode = False
                Exit Sub
            End If
        Else
            ' Outside plot mode, dis_mode2 at 2 gives the not-run message and clears pan but
            ' leaves plot_mode; any other value does nothing.
            If ModeModule.dis_mode2 = 2 Then
                MsgBox("You have not run the CFD Simulation for this model. Click on Run to start the Simulation.")
                pan = False
            Else

            End If
        End If

    End Sub
#End Region

#Region " Menu Objects "

#End Region

#Region " Controls "

    'ParaSim
    ' Added on 28th Nov, 2014
    Friend WithEvents cmbParaSimForCV As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' The label and the trial combo are shown only while ArrAllParaSim has entries; otherwise the
    ''' parametric view hides them.
    ''' </summary>
    Friend WithEvents lblParaSim As System.Windows.Forms.Label
    ' End of Addition

    'postprocessing

#End Region

End Class
