' Handles the main window's file commands: importing a .gds design with its .dtc data into a
' CoolSim document, opening a job and reading its results, saving, starting a new design and
' opening help. A job's files share one base path, and the .gds, .dtc and .jou names come from
' cutting the last three characters off the chosen name and adding the new extension. The saves
' rebuild the .gds and .dtc names from fname, so a successful load must set fname first. Loading
' follows a fixed order: clear and reload the design surface, read the data file, then run one
' forced update with display modes zeroed and FileOpenFlag and fopenBool raised, and restore the
' modes afterwards. After opening from the toolbar, result data fills the post-processing list,
' the scratch directory is emptied and the undo counters go back to zero.
#Region " Option Statements "

Option Explicit On 
Option Strict On

#End Region

Imports PriroLio.CalcModule
Imports PriroLio.MiscModules

Imports Welvoro.Comm.Containers
Imports Welvoro.Comm.Base
Imports Welvoro.Comm.Context
Imports Welvoro.CoolSim
Imports Welvoro.Comm.Gui
Imports Welvoro.Comm.IO
Imports Welvoro.Comm.Object
Imports Welvoro.Comm.Enums
Imports Welvoro.Comm.Values
Imports Welvoro.Legacy.LegacyFile


#Region " MainWindow Class "

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

#Region " Private Variables "

    ''' <summary>
    ''' Enabled only once an import or open has loaded a design.
    ''' </summary>
    Friend WithEvents btnDuct As System.Windows.Forms.Button
    ''' <summary>
    ''' fileOpenBttn_Click starts an open by firing this item's Click handlers through PerformClick.
    ''' </summary>
    Friend WithEvents openMenu As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Fired by both save handlers when fname is still empty, so a job with no path gets a Save As
    ''' prompt.
    ''' </summary>
    Friend WithEvents saveAsMenu As System.Windows.Forms.MenuItem

    ''' <summary>
    ''' True only while a loaded file goes through roomUpdate and the forced update; cleared right
    ''' after.
    ''' </summary>
    Private fopenBool As Boolean
    ''' <summary>
    ''' Cleared together with oldCopy and SelectCopy when a new design is started.
    ''' </summary>
    Private newCopy As PriroLio.GraphicObjects.GraphicObject
    Private oldCopy As PriroLio.GraphicObjects.GraphicObject
    ''' <summary>
    ''' Every top-level file in this directory is deleted at the end of each toolbar open.
    ''' </summary>
    Public scratch_dir As String
    ''' <summary>
    ''' Both undo counters are set back to zero after a toolbar open.
    ''' </summary>
    Private undo_level As Integer
    Private undo_count As Integer
    ''' <summary>
    ''' When False, the post-processing entries for XDV, XDO and DIFF are left as they were on open.
    ''' </summary>
    Private supcoolOn As Boolean
    Private test As String
    ''' <summary>
    ''' Counts of flagged SupCool objects by make, zeroed on each toolbar open before counting.
    ''' </summary>
    Private xdv_count As Integer
    Private xdo_count As Integer
    Private diff_count As Integer
    ''' <summary>
    ''' Both run flags are set False on every load.
    ''' </summary>
    Private run1 As Boolean
    Private run2 As Boolean
    ''' <summary>
    ''' Bare job name with no folder and no extension, shown after the product details in the window
    ''' title.
    ''' </summary>
    Private tName As String
    ''' <summary>
    ''' The .dtc and .gds names, rebuilt from fname before each save.
    ''' </summary>
    Private f2name As String
    Private f3name As String
    ''' <summary>
    ''' Cleared before the files are written on a toolbar save.
    ''' </summary>
    Private dummyrack1 As PriroLio.GraphicObjects.GraphicObject
    Private dummyrack2 As PriroLio.GraphicObjects.GraphicObject
    Private dummysupcool1 As PriroLio.GraphicObjects.GraphicObject
    ''' <summary>
    ''' Set to 1 from the surface reload until the forced update has run, then set back to 0.
    ''' </summary>
    Private FileOpenFlag As Integer
    ''' <summary>
    ''' Each import puts a new document here and adds it to m_currentPackage.
    ''' </summary>
    Private m_coolSimCommDoc As CoolSimDoc
    ''' <summary>
    ''' Created on the first import and reused later, so each import adds another document to the
    ''' same package.
    ''' </summary>
    Private m_currentPackage As CoolSimPackage
    ''' <summary>
    ''' True for the whole import and cleared on every way out of it.
    ''' </summary>
    Private m_NoUpdates As Boolean

#End Region

    ''' <summary>
    ''' Loads a .gds design and its .dtc data into a new CoolSimDoc; read2file fills the document
    ''' and CreateFromLegacy builds its graphics from that data.
    ''' </summary>
    Private Sub importMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles importMenu.Click
        ' The new document joins the package before the dialog opens; a cancelled dialog or a load
        ' that fails puts the earlier one back and clears m_NoUpdates, as a load that succeeds does.
        Dim earlierDoc As CoolSimDoc = m_coolSimCommDoc
        m_coolSimCommDoc = New CoolSimDoc 
        ' TryCast gives Nothing when no application is current or the current one is not CoolSim,
        ' and that is when one is created below.
        Dim app As CoolSimApplication = TryCast(Welvoro.Comm.Singletons.ApplicationManager.Instance.CurrentApplication, CoolSimApplication)
        If app Is Nothing Then
            ' The CoolSim comms read the current CoolSim application, its package and the units
            ' table, so the application is made and registered as CoolSim itself does at its start.
            app = New CoolSimApplication
            app.Name = Welvoro.CoolSim.Singletons.CoolSimConstants.Instance.ApplicationName.Value
            Welvoro.Comm.Singletons.ApplicationManager.Instance.AddApplication(app, Nothing)
            Welvoro.Comm.Singletons.ApplicationManager.Instance.CurrentApplication = app
            Welvoro.Comm.Singletons.UnitsManager.Instance.ReloadUnitsFromResource()
            app.PreInitializeApplication(app.Session.CurrentContext)
            app.InitializeApplication(app.Session.CurrentContext)
        End If
        Dim context As ICommContext = app.Session.CurrentContext
        If m_currentPackage Is Nothing Then
            m_currentPackage = New CoolSimPackage
            app.AddPackage(m_currentPackage)
        End If
        context.CurrentPackage = m_currentPackage
        m_currentPackage.Add(m_coolSimCommDoc)
        context.CurrentDocument = m_coolSimCommDoc
        context.CurrentRootDocument = m_coolSimCommDoc
        m_coolSimCommDoc.InitializeDocument(context)
        m_NoUpdates = True
        With OpenFilename
            '
            'resets the dialogue box properties
            '
            .Reset()
            .AddExtension = True
            .CheckPathExists = True
            .Filter = "Design Files(*.gds)|*.gds"
            .DefaultExt = ("gds")
            '
            'sets the initial directory
            '
            .InitialDirectory = System.IO.Directory.GetCurrentDirectory()
            .Title = "Import Graphic Surface"
            .RestoreDirectory = True
            '
            'open the file
            '
            If .ShowDialog() = DialogResult.OK Then
                ' The .dtc name comes from dropping the last three characters: "C:\jobs\hall.gds"
                ' becomes "C:\jobs\hall.dtc". The check runs before anything is cleared, so a
                ' missing .dtc leaves the current design on screen.
                If Not IO.File.Exists(.FileName.Remove(.FileName.Length - 3, 3) & "dtc") Then
                    MsgBox("The .gds file has been read but there is difficulty in finding the .dtc file." & vbCrLf & "Please make sure that both .gds and .dtc file for this job are placed in the same directory.", MsgBoxStyle.Critical)
                    m_coolSimCommDoc = earlierDoc
                    m_NoUpdates = False
                    Return
                End If
                before_load_a_file(sender, e)
                Dim t1fileName As String = OpenFilename.FileName
                run1 = False
                run2 = False
                f3name = t1fileName
                tName = f3name
                'remove the extension at the end
                tName = tName.Remove(tName.Length - 4, 4)
                ' With no separator in the name, tpos is -1 and Remove(0, 0) keeps the whole name.
                Dim tpos As Integer = tName.LastIndexOfAny("\/".ToCharArray())
                'remove all char toward the left until the last "\" or "/"
                tName = tName.Remove(0, tpos + 1)
                Me.Text = getAppName() & " " & getVersionString() & " " & getCompany() & "     " & tName
                Dim tfileName1 As String
                Dim tfileName3 As String
                tfileName1 = t1fileName
                tfileName1 = tfileName1.Remove(tfileName1.Length - 3, 3)
                Dim tRetVal As Boolean

                ' fname becomes "C:\jobs\hall.jou"; because it is not empty, later saves write in
                ' place instead of prompting.
                fname = tfileName1 & "jou"
                tfileName3 = tfileName1 & "dtc"

                ' The surface is emptied first so objects from the previous design do not mix with
                ' the loaded ones.
                DesignSurface1.DeleteAllObjects()
                DesignSurface1.LoadFromFile(t1fileName)
                FileOpenFlag = 1
                RestoreDefaultToAdvPostProPara()
                tRetVal = read2file(m_coolSimCommDoc)

                If tRetVal = False Then
                    MsgBox("File failed to load.", MsgBoxStyle.Critical)
                    m_coolSimCommDoc = earlierDoc
                    m_NoUpdates = False
                    Return
                End If 

                ' Builds the document's graphics from the legacy data that read2file just read.
                If Not m_coolSimCommDoc.CreateFromLegacy(True, context) Then
                    MsgBox("Failed to create graphics.", MsgBoxStyle.Critical)
                    m_coolSimCommDoc = earlierDoc
                    m_NoUpdates = False
                    Return
                End If 

                editPanel.Visible = True
                editobjTypeInput.SelectedItem = "ROOM"
                editroomupdate()

                ' InitialDirectory reads the current directory, and RestoreDirectory undoes
                ' changes the dialog makes, so this line is what makes the next dialog start in
                ' the job's folder.
                System.IO.Directory.SetCurrentDirectory(System.IO.Directory.GetParent(t1fileName).ToString)
                Dim ttemp_dis_mode1 As Integer
                Dim ttemp_dis_mode2 As Integer
                ' The display modes are saved and set to zero for the forced update, then restored
                ' afterwards.
                ttemp_dis_mode1 = ModeModule.dis_mode1
                ttemp_dis_mode2 = ModeModule.dis_mode2
                ModeModule.dis_mode1 = 0
                ModeModule.dis_mode2 = 0
                fopenBool = True
                roomUpdate()
                ' The room is selected so the update that follows acts on it, and it is deselected
                ' again after.
                DesignSurface1.SelectedObject = roomGraphicobject
                updateBttn_Click(sender, e)
                'the above code will automatically calls the update in post-processing
                'and set the FileOpenFlag to 0. However, if the user click the
                'update button again, it will not automaticall reset the flag.
                'It is set here in case the user clicks the update button again. 
                'It is to prevent an infantile loop.
                FileOpenFlag = 0
                DesignSurface1.SelectedObject = Nothing
                fopenBool = False
                ModeModule.dis_mode1 = ttemp_dis_mode1
                ModeModule.dis_mode2 = ttemp_dis_mode2
                ' With a simulation name, dis_mode2 becomes 1 and dis_mode1 keeps its restored
                ' value; with none, both become 0.
                If SimName <> "" Then
                    ModeModule.dis_mode2 = 1
                Else
                    ModeModule.dis_mode1 = 0
                    ModeModule.dis_mode2 = 0
                End If

                btnDuct.Enabled = True

                GenrateDuctAll()
                MessageBox.Show("File Loaded Successfully", "Design Surface", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' The same choice is made again after GenrateDuctAll and the message box, so the
                ' final modes follow it whatever those steps set.
                If SimName <> "" Then
                    ModeModule.dis_mode2 = 1
                Else
                    ModeModule.dis_mode1 = 0
                    ModeModule.dis_mode2 = 0
                End If
            Else
                m_coolSimCommDoc = earlierDoc
                m_NoUpdates = False
                Return
            End If
        End With
        ' Reached only by a load that succeeds; every failure path has already cleared the flag
        ' and returned.
        m_NoUpdates = False
    End Sub

    ''' <summary>
    ''' Has no Handles clause. It loads with no CoolSim document and wraps the load in Try, so an
    ''' exception shows a message and starts a new design through newMenu_Click.
    ''' </summary>
    Private Sub OLD_openMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        With OpenFilename
            '
            'resets the dialogue box properties
            '
            .Reset()
            .AddExtension = True
            .CheckPathExists = True
            .Filter = "Design Files(*.gds)|*.gds"
            .DefaultExt = ("gds")
            '
            'sets the initial directory
            '
            .InitialDirectory = System.IO.Directory.GetCurrentDirectory()
            .Title = "Load Graphic Surface"
            .RestoreDirectory = True
            '
            'open the file
            '
            If .ShowDialog() = DialogResult.OK Then
                before_load_a_file(sender, e)
                Dim t1fileName As String = OpenFilename.FileName 'String containing the filename of the generated dialogue box
                run1 = False
                run2 = False
                f3name = t1fileName
                tName = f3name
                'remove the extension at the end
                tName = tName.Remove(tName.Length - 4, 4)
                Dim tpos As Integer = tName.LastIndexOfAny("\/".ToCharArray())
                'remove all char toward the left until the last "\" or "/"
                tName = tName.Remove(0, tpos + 1)
                Me.Text = getAppName() & " " & getVersionString() & " " & getCompany() & "     " & tName
                Try
                    Dim tfileName1 As String
                    Dim tfileName3 As String
                    Dim tRetVal As Boolean
                    tfileName1 = t1fileName
                    tfileName1 = tfileName1.Remove(tfileName1.Length - 3, 3)
                    fname = tfileName1 & "jou"
                    tfileName3 = tfileName1 & "dtc"
                    ' Here the .dtc check runs after before_load_a_file and the title change, so a
                    ' missing .dtc returns with both of those already done.
                    If Not IO.File.Exists(tfileName3) Then
                        MsgBox("The .gds file has been read but there is difficulty in finding the .dtc file." & vbCrLf & "Please make sure that both .gds and .dtc file for this job are placed in the same directory.", MsgBoxStyle.Critical)
                        Return
                    End If

                    DesignSurface1.DeleteAllObjects()
                    DesignSurface1.LoadFromFile(t1fileName)
                    FileOpenFlag = 1   'to prevent the text to polygon conversions
                    RestoreDefaultToAdvPostProPara()
                    ' Passing Nothing reads the data file with no CoolSim document to fill.
                    tRetVal = read2file(Nothing)
                    If tRetVal = False Then
                        MsgBox("File failed to load.", MsgBoxStyle.Critical)
                        Return
                    End If

                    editPanel.Visible = True
                    editobjTypeInput.SelectedItem = "ROOM"
                    editroomupdate()

                    System.IO.Directory.SetCurrentDirectory(System.IO.Directory.GetParent(t1fileName).ToString)
                    Dim ttemp_dis_mode1 As Integer
                    Dim ttemp_dis_mode2 As Integer
                    ttemp_dis_mode1 = ModeModule.dis_mode1
                    ttemp_dis_mode2 = ModeModule.dis_mode2
                    ModeModule.dis_mode1 = 0
                    ModeModule.dis_mode2 = 0
                    fopenBool = True
                    roomUpdate()
                    DesignSurface1.SelectedObject = roomGraphicobject
                    updateBttn_Click(sender, e)
                    'the above code will automatically calls the update in post-processing
                    'and set the FileOpenFlag to 0. However, if the user click the
                    'update button again, it will not automaticall reset the flag.
                    'It is set here in case the user clicks the update button again. 
                    'It is to prevent an infantile loop.
                    FileOpenFlag = 0
                    DesignSurface1.SelectedObject = Nothing
                    fopenBool = False
                    ModeModule.dis_mode1 = ttemp_dis_mode1
                    ModeModule.dis_mode2 = ttemp_dis_mode2
                    If SimName <> "" Then
                        ModeModule.dis_mode2 = 1
                    Else
                        ModeModule.dis_mode1 = 0
                        ModeModule.dis_mode2 = 0
                    End If

                    btnDuct.Enabled = True

                    GenrateDuctAll()
                    MessageBox.Show("File Loaded Successfully", "Design Surface", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    If SimName <> "" Then
                        ModeModule.dis_mode2 = 1
                    Else
                        ModeModule.dis_mode1 = 0
                        ModeModule.dis_mode2 = 0
                    End If
                Catch ex As Exception
                    MessageBox.Show("File failed to load ", "Design Surface", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    newMenu_Click(sender, e)
                End Try
            Else
                Return
            End If
        End With

    End Sub


#Region " File Menu "

    ''' <summary>
    ''' The collection of all the operations dealing with opening files. 
    ''' </summary>
    Private Sub fileOpenBttn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fileOpenBttn.Click
        ' PerformClick runs openMenu's Click handlers before the next line. The results check and
        ' the scratch cleanup below run whatever those handlers did.
        openMenu.PerformClick()
        If checkforResultsFile() Then
            readCracData()
            readRackData()
            readPDUData()


            ' Grill data is read only when the room has a return plenum; when it has none, an
            ' existing GRILL entry is left in the list.
            If objRoom.Retplenum Then
                readGrillData()
                If Not postObj.Items.Contains("GRILL") Then
                    postObj.Items.Add("GRILL")
                End If
            End If
            readTileData()

            'Add CABLE_CUTOUT immediately since it's position is not affected by cracs
            Dim i As Integer
            Dim j As Integer
            xdv_count = 0
            xdo_count = 0
            diff_count = 0
            ' Example: three flagged SupCool objects with makes XDV, XDV and another give
            ' xdv_count 2, xdo_count 0 and diff_count 1, so XDV and DIFF are read and listed and
            ' XDO is removed.
            If supcoolOn Then
                For i = 0 To SupCool_count - 1
                    If SupCoolobject(i).flag Then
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

                ' Each entry is added when its count is above zero and removed when it is zero, so
                ' the list matches the loaded job.
                If xdv_count > 0 Then
                    readXDVData()
                    If Not postObj.Items.Contains("XDV") Then
                        postObj.Items.Add("XDV")
                    End If
                Else
                    If postObj.Items.Contains("XDV") Then
                        postObj.Items.Remove("XDV")
                    End If
                End If
                If xdo_count > 0 Then
                    readxdoData()
                    If Not postObj.Items.Contains("XDO") Then
                        postObj.Items.Add("XDO")
                    End If
                Else
                    If postObj.Items.Contains("XDO") Then
                        postObj.Items.Remove("XDO")
                    End If
                End If
                If diff_count > 0 Then
                    readdiffData()
                    If Not postObj.Items.Contains("DIFF") Then
                        postObj.Items.Add("DIFF")
                    End If
                Else
                    If postObj.Items.Contains("DIFF") Then
                        postObj.Items.Remove("DIFF")
                    End If
                End If
            End If
            ' readcable_cutoutData is called once for every flagged cable, but
            ' the CABLE CUTOUT entry is added only once.
            For j = 0 To cable_count - 1
                If cableObject(j).flag Then
                    If Not postObj.Items.Contains("CABLE CUTOUT") Then
                        postObj.Items.Add("CABLE CUTOUT")
                    End If
                    readcable_cutoutData()
                End If

            Next j
        End If
        ' Runs on every toolbar open, with or without a results file; GetFiles lists top-level
        ' files only, so subfolders stay.
        Dim objScratch() As String = IO.Directory.GetFiles(scratch_dir)

        Dim ix As Integer
        For ix = 0 To objScratch.Length - 1
            ' The existence check skips any entry that has gone between listing and deleting.
            If IO.File.Exists(objScratch(ix)) Then
                IO.File.Delete(objScratch(ix))
            End If
        Next ix
        undo_level = 0
        undo_count = 0
    End Sub

#Region " Save Menu Changes "

    ''' <summary>
    ''' Saves in place when fname holds a job path and otherwise hands off to Save As; both branches
    ''' end with nothing selected and the edit panel hidden.
    ''' </summary>
    Private Sub saveMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles saveMenu.Click
        If fname <> "" Then
            Dim t3file_name As String
            Dim t4file_name As String
            Dim old_crac As Boolean
            Dim old_tile As Boolean
            Dim old_baffle As Boolean
            Dim old_block As Boolean
            Dim old_rack As Boolean
            Dim old_cable As Boolean
            Dim old_grill As Boolean
            Dim old_room As Boolean
            Dim old_plenum As Boolean

            ' The earlier view states are kept in the old_ locals, and every view option is then
            ' switched on before the files are written.
            old_crac = onCRAC.Checked
            old_rack = showRack.Checked
            old_tile = showTile.Checked
            old_baffle = showBaffle.Checked
            old_block = showBlock.Checked
            old_cable = showCable.Checked
            old_grill = showGrill.Checked
            old_room = showRoom.Checked
            old_plenum = showPlenum.Checked

            onCRAC.Checked = True
            showRack.Checked = True
            showTile.Checked = True
            showBaffle.Checked = True
            showBlock.Checked = True
            showCable.Checked = True
            showGrill.Checked = True
            showRoom.Checked = True
            showPlenum.Checked = True

            ' Example: fname "C:\jobs\hall.jou" gives f3name "C:\jobs\hall.gds" and f2name
            ' "C:\jobs\hall.dtc".
            f2name = fname.Remove(fname.Length - 3, 3)
            f3name = f2name & "gds"
            f2name = f2name & "dtc"

            ' save2file runs before save3file; neither takes arguments, so the names are set in
            ' the fields above first.
            save2file()

            save3file()

            t3file_name = fname
            t4file_name = IO.Directory.GetCurrentDirectory() & "\test\bin\para.jou"
            DesignSurface1.SelectedObject = Nothing
            editPanel.Visible = False
        Else
            saveAsMenu.PerformClick()
            DesignSurface1.SelectedObject = Nothing
            editPanel.Visible = False
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Like saveMenu_Click, but it also switches on the XDV and XDO views, clears the dummy objects
    ''' first, and leaves the selection and edit panel as they are.
    ''' </summary>
    Private Sub fileSaveBttn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fileSaveBttn.Click
        If fname <> "" Then
            Dim t3file_name As String
            Dim old_crac As Boolean
            Dim old_tile As Boolean
            Dim old_baffle As Boolean
            Dim old_block As Boolean
            Dim old_rack As Boolean
            Dim old_cable As Boolean
            Dim old_grill As Boolean
            Dim old_room As Boolean
            Dim old_plenum As Boolean
            Dim old_xdv As Boolean
            Dim old_xdo As Boolean

            old_crac = onCRAC.Checked
            old_rack = showRack.Checked
            old_tile = showTile.Checked
            old_baffle = showBaffle.Checked
            old_block = showBlock.Checked
            old_cable = showCable.Checked
            old_grill = showGrill.Checked
            old_room = showRoom.Checked
            old_plenum = showPlenum.Checked
            old_xdv = showXDV.Checked
            old_xdo = showXDO.Checked

            onCRAC.Checked = True
            showRack.Checked = True
            showTile.Checked = True
            showBaffle.Checked = True
            showBlock.Checked = True
            showCable.Checked = True
            showGrill.Checked = True
            showRoom.Checked = True
            showPlenum.Checked = True
            showXDV.Checked = True
            showXDO.Checked = True

            f2name = fname.Remove(fname.Length - 3, 3)
            f3name = f2name & "gds"
            f2name = f2name & "dtc"

            dummyrack1 = Nothing
            dummyrack2 = Nothing
            dummysupcool1 = Nothing


            save2file()

            save3file()

            t3file_name = fname
        Else
            ' On the Save As branch only the two rack dummies are cleared; dummysupcool1 keeps its
            ' value.
            dummyrack1 = Nothing
            dummyrack2 = Nothing

            saveAsMenu.PerformClick()
        End If

    End Sub

#Region " Help Menu "

    ''' <summary>
    ''' The copy references are cleared before the new design starts, so no object from the previous
    ''' design stays referenced.
    ''' </summary>
    Private Sub fileNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fileNew.Click
        newCopy = Nothing
        oldCopy = Nothing
        SelectCopy = Nothing

        newMenu_Click(sender, e)
    End Sub

#End Region

    ''' <summary>
    ''' Help from the file menu opens the same quick reference as its own handler.
    ''' </summary>
    Private Sub fileHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fileHelp.Click
        quickRef_Click(sender, e)
    End Sub

#End Region

End Class
#End Region
