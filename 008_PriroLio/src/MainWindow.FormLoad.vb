Imports GraphicObjects
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports System.Drawing.Rectangle
Imports System.Math
Imports System.Drawing.Imaging
Imports Microsoft.Win32
Imports System.Diagnostics
Imports System.Threading
Imports System.IO
Imports System.Security.Permissions
Imports Welvoro.RSFLib
Imports Welvoro.CoolSim
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Load handler that resets the editor to a fresh default model. It clears interaction and
    ''' selection state, ends a process left from an earlier run and cleans the expdir folder. On
    ''' the first load only, it also writes a registry value, scales the layout to the screen and
    ''' shows a splash. It then sets built-in defaults for the create and edit controls and
    ''' overrides them from the .def files in the user's CoolSim_Def folder. After that it builds
    ''' and selects the room object, rewrites New-Lib.jou, empties the scratch folder and applies
    ''' the stored unit indices. firsttime gates the first-load steps and is cleared near the end,
    ''' so a second call skips them.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' FloorFlag and the remembered old_cX and old_cZ values are zeroed, so a reload starts
        ' from the same values as a fresh start instead of carrying over those of the last model.
        FloorFlag = 0
        old_cX = 0
        old_cZ = 0

        If firsttime Then
            Dim regobj As CReg = New CReg
            Dim value As Integer = 0
            ' Runs only on the first load. CReg.WriteValue is passed the current-user hive, the
            ' Internet Explorer FeatureControl key for FEATURE_LOCALMACHINE_LOCKDOWN, the value
            ' name iexplore.exe and the Integer 0.
            regobj.WriteValue(regobj.HKeyCurrentUser, "Software\Microsoft\Internet Explorer\Main\FeatureControl\FEATURE_LOCALMACHINE_LOCKDOWN", "iexplore.exe", value)
        End If

        ' Any exception is swallowed. If Close or Dispose throws, the replacement form is not
        ' created and frm26 keeps its old instance.
        Try
            frm26.Close()
            frm26.Dispose()
            frm26 = New AssessmentReportForm
        Catch ex As Exception

        End Try
        ' airId refers to a process left from an earlier run. GetProcessById throws when no such
        ' process exists, and the Catch then clears the id. The one-second pause after Kill comes
        ' before the expdir cleanup below.
        If airId <> -1 Then
            Try
                Dim ps As Process
                ps = Process.GetProcessById(airId)
                If ps.HasExited Then
                    airId = -1
                Else
                    ps.Kill()
                    ps.Dispose()
                    airId = -1
                    System.Threading.Thread.Sleep(1000)
                End If

            Catch ex As Exception
                airId = -1

            End Try
        End If
        ' With more than four files, the directory is kept and only these four named files are
        ' removed. File.Delete does not fail when a name is absent. With four or fewer files, the
        ' whole directory is deleted recursively.
        If Directory.Exists(expdir) Then
            Dim filentries As String()
            filentries = Directory.GetFiles(expdir)
            If filentries.Length > 4 Then
                System.IO.File.Delete(expdir & "\model")
                System.IO.File.Delete(expdir & "\problem")
                System.IO.File.Delete(expdir & "\messages.log")
                System.IO.File.Delete(expdir & "\socket_number")
            Else
                ' The recursive delete also removes any subfolders. This block is outside any Try,
                ' so an IOException, for example from a file still held open, propagates out of
                ' the Load handler and none of the steps below run.
                System.IO.Directory.Delete(expdir, True)
            End If
        End If
        view_mode = False
        Call InittheRack()

        ' The four direction flags start False on every load, alongside the other per-session
        ' state reset in this method.
        N_FLAG = False
        S_FLAG = False
        E_FLAG = False
        W_FLAG = False

        ' The default tile grid is 2 with the feet option checked and the millimetre option
        ' unchecked. The tileszId test after Units.def sets these same three values again, so both
        ' places must agree if the default changes.
        TILE_SIZE = 2
        DO_TILE_SNAP = False
        onTileSnap.Checked = False
        offTileSnap.Checked = True
        mmTile.Checked = False
        ftTile.Checked = True

        ' SNAP_X, SNAP_Z, OFF_X and OFF_Z return to 0 on each load, so no offset from the previous
        ' model survives a reload.
        SNAP_X = 0
        SNAP_Z = 0

        ' The CRAC create controls start at flow type index 0 and front flow direction "+Z".
        ' CRAC.def reads both again when that file exists, so these are only the values used
        ' without it.
        createCRACflowType.SelectedIndex = 0
        createFrontflowDir.SelectedItem = "+Z"

        tileszId = 0

        OFF_X = 0
        OFF_Z = 0

        ' The three Delta values start at 0.01 on every load and are not changed again anywhere in
        ' this method.
        Delta_x = 0.01
        Delta_y = 0.01
        Delta_z = 0.01

        ' All unit indices start at 0 except cpUnit, which starts at 6. The same index 6 is used
        ' below for heatrejecUnit, editCrackHeatRejecUnit and LoadCurve1.heatu. Units.def, when
        ' present, replaces every one of these except idQuant, since its eight lines cover only
        ' ldUnit, cpUnit, frUnit, presUnit, pwUnit, tileszId, tmUnit and velUnit.
        ldUnit = 0
        ldUnit = 0
        ldUnit = 0
        tmUnit = 0
        idQuant = 0
        frUnit = 0
        cpUnit = 6
        pwUnit = 0
        presUnit = 0
        velUnit = 0

        ' TempUnit and PressureUnit are copied before Units.def is read below. They keep these
        ' starting values and are not reassigned in this method.
        TempUnit = tmUnit
        PressureUnit = presUnit

        showtext.ForeColor = Color.Blue

        ' The surface goes back to zoom 1.0 and the scroll origin. old_zoom and new_zoom are set
        ' to 1.0 near the end of this method to match.
        DesignSurface1.Zoom = 1.0
        DesignSurface1.AutoScrollPosition = New Point(0, 0)

        ' The navigation form is placed at the window's bottom-right corner using the size before
        ' scaling. Example: window at (0,0), 1040x780, nav form 200x150 gives (840,630).
        nft = -1
        ' The previous navigation form is closed before a new one takes its place, and nft goes to
        ' -1. Only the location assignment is inside the Try, so if it fails the new form keeps
        ' its default position and loading goes on.
        nfrm.Close()
        nfrm = New CoolSimNavForm()
        Try
            nfrm.Location = New Point(MyBase.Location.X + Me.Width - nfrm.Width, MyBase.Location.Y + Me.Height - nfrm.Height)
        Catch ex As Exception

        End Try


        ' Copy buffers, selection rectangles, the three selection lists, the selection box and its
        ' position are emptied, so a reload does not keep objects or rectangles from the previous
        ' model.
        newCopy = Nothing
        oldCopy = Nothing
        showcolumn = True
        showRow = True
        SelectCopy = Nothing
        mselectrect = Nothing
        selectRect = Nothing

        zoomRect = Nothing
        selectedObject.Clear()
        mselectedobject.Clear()
        cselectedobject.Clear()
        cselectrect = Nothing
        SBox = Nothing
        SBox_X = 0
        SBox_Y = 0

        mv_flag = False
        copy_x = 0
        copy_z = 0


        mouse_select = False
        win_select = False

        windowZoom = False
        ' org_res_wid and org_res_ht hold the full primary-screen size, while the scaling below
        ' compares against the working area, which leaves out the taskbar. Unlike the scaling,
        ' these two are recorded on every load.
        org_res_wid = Screen.PrimaryScreen.Bounds.Width
        org_res_ht = Screen.PrimaryScreen.Bounds.Height
        xdv_plot = False
        xdo_plot = False

        ' Both ratios start at 1, so an axis that already fits inside the working area is not
        ' shrunk by the first two tests.
        Dim x_ratio As Double = 1
        Dim y_ratio As Double = 1
        N_c = 0
        N_R = 0
        ' The supplemental-cooling thermostat fields start at 75 with unit index 0 in both the
        ' create and edit panels. The Integer is turned into text on assignment.
        createsupcoolthermotemp.Text = 75
        editsupcoolthermotemp.Text = 75
        createsupcoolthermotempUnit.SelectedIndex = 0
        editsupcoolthermotempUnit.SelectedIndex = 0
        ' Scaling only runs while firsttime is set, and firsttime is cleared near the end of this
        ' method. Later calls skip it, which matters because the scaling multiplies the current
        ' sizes and would shrink the window again on each repeat. The height is scaled first, and
        ' the width then follows the height through the original aspect ratio. Example: a 1040x780
        ' form on a 1280x680 working area gives y_ratio 680/780 ≈ 0.872, a height of 680 and a
        ' width of about 907.
        If firsttime Then
            Dim org_ratio As Double = Me.Width / Me.Height
            If Screen.PrimaryScreen.WorkingArea.Width < Me.Width Then
                x_ratio = Screen.PrimaryScreen.WorkingArea.Width / Me.Width
            End If
            If Screen.PrimaryScreen.WorkingArea.Height < Me.Height Then
                y_ratio = Screen.PrimaryScreen.WorkingArea.Height / Me.Height
            End If
            ' Height is an Integer, so the product is rounded to whole pixels. With y_ratio 1 the
            ' height stays as it is and only the aspect-ratio width line can change the width.
            Me.Height *= y_ratio
            vert_ratio = y_ratio
            Me.Width = Me.Height * org_ratio
            ' x_ratio is recomputed here from the new width against a 1040-pixel reference, so the
            ' value from the working-area test above is replaced. horz_ratio and vert_ratio keep
            ' the two factors for use elsewhere.
            x_ratio = Me.Width / 1040
            horz_ratio = x_ratio
            Dim surfacebound As Rectangle
            Dim g As Graphics = Me.CreateGraphics
            Dim MF As Font
            ' The design surfaces only have their width and height multiplied, so their location
            ' stays where it is. Every other control goes through Control.Scale, which moves and
            ' resizes it and its children.
            For Each ctrl As Control In Me.Controls
                MF = ctrl.Font
                If ctrl.Name = "DesignSurface1" Or ctrl.Name = "DesignSurface2" Then
                    ctrl.Height = y_ratio * ctrl.Height
                    ctrl.Width = x_ratio * ctrl.Width
                Else
                    ctrl.Scale(x_ratio, y_ratio)
                End If
            Next
            ' SurfaceBounds must be assigned before the margins, because the margins are read back
            ' from SurfaceBounds. X and Y stay 0. Example at ratio 1 with a 700x500 surface:
            ' bounds 724x524 and margins 714x514.
            surfacebound.Width = DesignSurface1.Width + 24 * x_ratio
            surfacebound.Height = DesignSurface1.Height + 24 * y_ratio
            DesignSurface1.SurfaceBounds = surfacebound
            surfacebound.Width = DesignSurface1.SurfaceBounds.Width - 10 * x_ratio
            surfacebound.Height = DesignSurface1.SurfaceBounds.Height - 10 * y_ratio
            DesignSurface1.SurfaceMargins = surfacebound
            surfacebound.Width = DesignSurface2.Width + 24 * x_ratio
            surfacebound.Height = DesignSurface2.Height + 24 * y_ratio
            DesignSurface2.SurfaceBounds = surfacebound
            surfacebound.Width = DesignSurface2.SurfaceBounds.Width - 10 * x_ratio
            surfacebound.Height = DesignSurface2.SurfaceBounds.Height - 10 * y_ratio
            DesignSurface2.SurfaceMargins = surfacebound
            ' The form font is scaled by the horizontal factor after the controls. Controls that
            ' inherit the form's font follow this size. Example: 8.25 pt at x_ratio 0.872 becomes
            ' about 7.19 pt.
            Dim s1 As Double
            s1 = Me.Font.SizeInPoints
            s1 *= x_ratio
            Me.Font = New Font(Me.Font.FontFamily, s1)


            ' img_wid follows the same horizontal factor as the controls. Example: horz_ratio
            ' 0.872 gives 728 × 0.872 ≈ 635, and at ratio 1 it stays 728.
            img_wid = 728 * horz_ratio
        End If
        Dim sz As Size
        sz.Width = Me.Size.Width
        sz.Height = Me.Size.Height
        AppDir = test
        ' AppDir ends up as the executable's folder. outDir is a copy of it, so the two delete
        ' checks below both look in Application.StartupPath.
        AppDir = Application.StartupPath
        Dim outDir As String = AppDir
        Dim l As New SplashForm
        initBlock()
        If firsttime Then
            ' Refresh paints the splash before the two-second Sleep blocks the UI thread. It is
            ' closed at the end of this method under the same firsttime test.
            l.Show()
            l.BringToFront()
            l.Refresh()
            Threading.Thread.Sleep(2000)
        End If
        ' out.txt and license.bat are removed from the startup folder on every load.
        If File.Exists(outDir & "\out.txt") = True Then
            File.Delete(outDir & "\out.txt")
        End If
        If File.Exists(AppDir & "\license.bat") = True Then
            File.Delete(AppDir & "\license.bat")
        End If

        ' The display modes are zeroed in both places they live, the form fields and ModeModule,
        ' so the two copies agree after a reload.
        dis_mode1 = 0
        dis_mode2 = 0
        ModeModule.dis_mode1 = 0
        ModeModule.dis_mode2 = 0

        ' SimLoc and App_dir use the process's current directory, which can differ from
        ' Application.StartupPath used for AppDir.
        SimLoc = System.IO.Directory.GetCurrentDirectory.ToString
        SimName = ""
        Dim myToolTip As New ToolTip()
        ' The title is rebuilt only when tName is empty. Otherwise the window keeps whatever title
        ' it already had.
        If tName = "" Then
            Me.Text = getAppName() & " " & getVersionString() & " " & getCompany() & "    Default Model"
        End If
        ' The run flags and the three intersect flags for create, copy and move all start False on
        ' each load.
        run1 = False
        run2 = False

        create_intersect = False
        copy_intersect = False
        move_intersect = False
        App_dir = System.IO.Directory.GetCurrentDirectory()
        ' With plot_mode False, DesignSurface1 is shown and DesignSurface2 is hidden, so the
        ' session starts on the editing surface.
        plot_mode = False
        DesignSurface1.Visible = True
        DesignSurface2.Visible = False
        ' Runs the Normal Mode button handler so the view starts out of pan mode.
        returnPanBttn_Click(sender, e)

        ' The ambient room temperature of 72 and the wall resistance of 2.0 each carry unit index
        ' 0. No later line in this method changes them, including the .def reads.
        AdroomTemp = 72
        AdroomTempUnit = 0
        WallRes = 2.0
        wallResUnit = 0

        myToolTip.Active = True
        ' Tooltips appear with no delay and stay for 3000 ms.
        myToolTip.InitialDelay = 0
        myToolTip.AutoPopDelay = 3000
        ' A single ToolTip instance serves every button listed below, so the zero initial delay
        ' and the 3000 ms display time apply to all of them.
        myToolTip.SetToolTip(alignXBttn, "Align along X")
        myToolTip.SetToolTip(checkDataCenter, " Datacenter Assessment")

        myToolTip.SetToolTip(createGril, "Ceiling Grill")

        myToolTip.SetToolTip(revFlow, "Reverse Flow Direction")
        myToolTip.SetToolTip(PlotMode, "Cool View")
        myToolTip.SetToolTip(runIcon, "Run")
        myToolTip.SetToolTip(statIcon, "View Status")
        myToolTip.SetToolTip(showIcon, "Show Report")
        myToolTip.SetToolTip(editUndoIcon, "Undo")
        myToolTip.SetToolTip(widnowZoom, "Window Zoom")
        ' The char literal is turned into a one-character string, so the tooltip text reads "Go to
        ' Col & Row".
        Dim go_str As String = "Go to Col " & "&"c.ToString & " Row"
        myToolTip.SetToolTip(gotoColRow, go_str)
        myToolTip.SetToolTip(copyBttn, "Copy")
        myToolTip.SetToolTip(panButton, "Pan Mode")
        myToolTip.SetToolTip(DoubleX, "Zoom In")
        myToolTip.SetToolTip(HalfX, "Zoom Out")
        myToolTip.SetToolTip(fitToScreen, "Fit to Screen")
        myToolTip.SetToolTip(returnPanBttn, "Normal Mode")
        myToolTip.SetToolTip(ModelDescript, "Model Description")
        myToolTip.SetToolTip(alignZBttn, "Align along Z")
        myToolTip.SetToolTip(editupdatebttn, "Update")
        myToolTip.SetToolTip(CheckModelBttn, "Check Intersection")

        myToolTip.SetToolTip(deleteBttn, "Delete")
        myToolTip.SetToolTip(fileNew, "File New")
        myToolTip.SetToolTip(fileHelp, "Quick Reference")
        myToolTip.SetToolTip(fileOpenBttn, "File Open")
        myToolTip.SetToolTip(fileSaveBttn, "File Save")
        myToolTip.SetToolTip(createobjBttn, "Create Object")
        myToolTip.SetToolTip(bttnSaveasDef, "Save As Default")

        myToolTip.SetToolTip(createCable, "Cable Cutout")
        myToolTip.SetToolTip(createRoom, "Room")
        myToolTip.SetToolTip(createCrac, "CRAC")
        myToolTip.SetToolTip(createRack, "Rack")
        myToolTip.SetToolTip(createBaffle, "Baffle")
        myToolTip.SetToolTip(createTiles, "Vent Tile")
        myToolTip.SetToolTip(createBlock, "Block")
        myToolTip.SetToolTip(updateBttn, "Update")
        myToolTip.SetToolTip(editCopy, "Copy")
        myToolTip.SetToolTip(editDeleteBttn, "Delete")
        myToolTip.SetToolTip(createSup, "Supplemental Cooling")
        myToolTip.SetToolTip(editSaveasDefBttn, "Save As Default")
        myToolTip.SetToolTip(btnDuct, "Duct System")
        editTileOpenAreaUnit.SelectedIndex = 0
        ' By default there are five rack entries, each with no cable cutout, a flow percent of 20
        ' and cutout sizes of 6 by 6. lcu and wcu start at 1 and indCable at False. Rack.def
        ' replaces all of these when it exists.
        loadrack.num = 5
        loadrack.lcu = 1
        loadrack.wcu = 1
        loadrack.indCable = False
        ' ReDim x(n) creates n+1 elements with upper bound n. The loop fills 0 to n-1, so the last
        ' slot keeps its type default. Example: num 5 gives indices 0 to 5, and index 5 stays
        ' False or 0.
        ReDim loadrack.cable(loadrack.num)
        ReDim loadrack.perflow(loadrack.num)
        ReDim loadrack.lofcab(loadrack.num)
        ReDim loadrack.wofcab(loadrack.num)
        For i As Integer = 0 To loadrack.num - 1

            loadrack.cable(i) = False
            loadrack.perflow(i) = 20
            loadrack.lofcab(i) = 6
            loadrack.wofcab(i) = 6
        Next
        ' The density defaults are copied into DensityModule field by field.
        density.method = False
        density.density = 0.07647
        density.height = 0.0
        density.denunit = 0
        density.hghunit = 2
        DensityModule.method = density.method
        DensityModule.density = density.density
        DensityModule.denunit = density.denunit
        DensityModule.height = density.height
        DensityModule.hghunit = density.hghunit

        'PLOT CURVE
        LoadCurve.num = 4
        ' The flow and thermostat defaults go through an SI round trip using frUnit and tmUnit.
        ' Both are still 0 at this point, so the values stay in unit index 0.
        LoadCurve.flowRate = returnFlowUsingUnit(returnFlowtoSi(80, 0), frUnit)
        LoadCurve.flowRateUnit = frUnit
        LoadCurve.tstat = (returntempusingUnitAbsolute(returntokelvinAbsolute(75, 0), tmUnit))
        LoadCurve.tstatu = tmUnit
        ' The return, temperature and drop unit slots all take tmUnit, while heatu takes cpUnit,
        ' which is still the default 6 here because Units.def has not been read yet.
        LoadCurve.retu = tmUnit
        LoadCurve.tempu = tmUnit
        LoadCurve.dropu = tmUnit
        LoadCurve.heatu = cpUnit

        ' Each of the nine arrays gets num + 1 slots. For num 4 that is indices 0 to 4, and the
        ' loop below fills 0 to 3.
        ReDim LoadCurve.data1(LoadCurve.num)
        ReDim LoadCurve.data2(LoadCurve.num)
        ReDim LoadCurve.data3(LoadCurve.num)
        ReDim LoadCurve.data4(LoadCurve.num)
        ReDim LoadCurve.data5(LoadCurve.num)
        ReDim LoadCurve.atu(LoadCurve.num)
        ReDim LoadCurve.hru(LoadCurve.num)
        ReDim LoadCurve.stu(LoadCurve.num)
        ReDim LoadCurve.tdu(LoadCurve.num)
        LoadCurve.method = 1
        ' LoadCurve.method was just set to 1, so only the method-1 branch runs here. That branch
        ' fills stu and data2 to data5 and leaves hru and tdu at their defaults.
        For i As Integer = 0 To LoadCurve.num - 1
            ' data1 of each of the four rows is 80 in temperature unit 0, put through the Absolute
            ' conversion pair and then into tmUnit.
            LoadCurve.data1(i) = (returntempusingUnitAbsolute(returntokelvinAbsolute(80, 0), tmUnit))
            LoadCurve.atu(i) = tmUnit
            If (LoadCurve.method = 0) Then
                LoadCurve.hru(i) = cpUnit
                LoadCurve.data2(i) = returnCCapUsingUnit(returntoWatt(5, 6), cpUnit)
                LoadCurve.data3(i) = (returntempusingUnitAbsolute(returntokelvinAbsolute(60, 0), tmUnit))
                LoadCurve.data4(i) = returnCCapUsingUnit(returntoWatt(5, 6), cpUnit)
                LoadCurve.data5(i) = returntempusingUnit(returntoKelvin(20, 0), tmUnit)
            End If
            If (LoadCurve.method = 1) Then
                LoadCurve.stu(i) = tmUnit
                LoadCurve.data2(i) = (returntempusingUnitAbsolute(returntokelvinAbsolute(60, 0), tmUnit))
                LoadCurve.data3(i) = (returntempusingUnitAbsolute(returntokelvinAbsolute(60, 0), tmUnit))
                ' returntoWatt(5, 6) reads 5 in capacity unit index 6, and cpUnit is also 6 at
                ' this point, so the value is converted back into the same index it came from.
                LoadCurve.data4(i) = returnCCapUsingUnit(returntoWatt(5, 6), cpUnit)
                ' data5 goes through returntoKelvin and returntempusingUnit, a different
                ' conversion pair from the Absolute pair that data1 to data3 use, so a change to
                ' those functions affects the two groups separately.
                LoadCurve.data5(i) = returntempusingUnit(returntoKelvin(20, 0), tmUnit)


            End If
            If (LoadCurve.method = 2) Then
                LoadCurve.tdu(i) = tmUnit
                LoadCurve.data2(i) = returntempusingUnit(returntoKelvin(20, 0), tmUnit)
                LoadCurve.data3(i) = (returntempusingUnitAbsolute(returntokelvinAbsolute(60, 0), tmUnit))
                LoadCurve.data4(i) = returnCCapUsingUnit(returntoWatt(5, 6), cpUnit)
                LoadCurve.data5(i) = returntempusingUnit(returntoKelvin(20, 0), tmUnit)
            End If

        Next


        ' LoadCurve1 uses the same layout as LoadCurve but stores literal numbers with unit index
        ' 0 and no conversion. SupCool.Def replaces these values when that file exists.
        LoadCurve1.num = 4
        LoadCurve1.flowRate = 80
        LoadCurve1.flowRateUnit = 0
        LoadCurve1.tstat = 75
        LoadCurve1.tstatu = 0
        LoadCurve1.retu = 0
        LoadCurve1.tempu = 0
        LoadCurve1.dropu = 0
        LoadCurve1.heatu = 6

        ReDim LoadCurve1.data1(LoadCurve1.num)
        ReDim LoadCurve1.data2(LoadCurve1.num)
        ReDim LoadCurve1.data3(LoadCurve1.num)
        ReDim LoadCurve1.data4(LoadCurve1.num)
        ReDim LoadCurve1.data5(LoadCurve1.num)
        ReDim LoadCurve1.atu(LoadCurve1.num)
        ReDim LoadCurve1.hru(LoadCurve1.num)
        ReDim LoadCurve1.stu(LoadCurve1.num)
        ReDim LoadCurve1.tdu(LoadCurve1.num)
        LoadCurve1.method = 1
        For i As Integer = 0 To LoadCurve1.num - 1
            LoadCurve1.data1(i) = 80
            LoadCurve1.atu(i) = 0
            If (LoadCurve1.method = 0) Then
                LoadCurve1.hru(i) = 0
                LoadCurve1.data2(i) = 20
                LoadCurve1.data3(i) = 60
                LoadCurve1.data4(i) = 5
                LoadCurve1.data5(i) = 20
            End If
            If (LoadCurve1.method = 1) Then
                ' In this method-1 branch, stu is 1 and data3 is 55. LoadCurve above uses tmUnit
                ' and 60 for the same slots, so the two curves do not start identical.
                LoadCurve1.stu(i) = 1
                LoadCurve1.data2(i) = 60
                LoadCurve1.data3(i) = 55
                LoadCurve1.data4(i) = 5
                LoadCurve1.data5(i) = 20
            End If
            If (LoadCurve1.method = 2) Then
                LoadCurve1.tdu(i) = 1
                LoadCurve1.data2(i) = 20
                LoadCurve1.data3(i) = 60
                LoadCurve1.data4(i) = 5
                LoadCurve1.data5(i) = 20
            End If

        Next
        ' End of PlotCurve data 

        'Load Specification Data
        LoadSpec.inlet_num = 1
        LoadSpec.inlet_len = 24.0
        LoadSpec.inlet_wid = 48.0
        LoadSpec.inlet_lenu = 1
        LoadSpec.inlet_widu = 1
        ReDim LoadSpec.inlet_offx(LoadSpec.inlet_num)
        ReDim LoadSpec.inlet_offxu(LoadSpec.inlet_num)
        ReDim LoadSpec.inlet_offz(LoadSpec.inlet_num)

        ReDim LoadSpec.inlet_offzu(LoadSpec.inlet_num)

        For i As Integer = 0 To LoadSpec.inlet_num - 1
            LoadSpec.inlet_offx(i) = 0.0
            LoadSpec.inlet_offxu(i) = 1
            LoadSpec.inlet_offz(i) = 0.0
            LoadSpec.inlet_offzu(i) = 1
        Next
        'Outlet data

        LoadSpec.outlet_num = 1
        LoadSpec.outlet_len = 24.0
        LoadSpec.outlet_wid = 48.0
        LoadSpec.outlet_lenu = 1
        LoadSpec.outlet_widu = 1
        ReDim LoadSpec.outlet_offx(LoadSpec.outlet_num)
        ReDim LoadSpec.outlet_offxu(LoadSpec.outlet_num)
        ReDim LoadSpec.outlet_offz(LoadSpec.outlet_num)

        ReDim LoadSpec.outlet_offzu(LoadSpec.outlet_num)

        For i As Integer = 0 To LoadSpec.outlet_num - 1
            LoadSpec.outlet_offx(i) = 0.0
            LoadSpec.outlet_offxu(i) = 1
            LoadSpec.outlet_offz(i) = 0.0
            LoadSpec.outlet_offzu(i) = 1
        Next

        ' The create type list is emptied on every load and gets ROOM back at once. The other
        ' object types are added only in the flag block further down.
        objTypesCreate.Items.Clear()
        objTypesCreate.Items.Add("ROOM")
        editSupMake.SelectedIndex = 0
        ' editSupMake was just set to 0, so only the first branch runs here, and the edit model
        ' list holds XDV8 and XDV10 until SupCool.Def rebuilds it.
        If (editSupMake.SelectedIndex = 0) Then
            editSupModel.Items.Clear()
            editSupModel.Items.Add("XDV8")
            editSupModel.Items.Add("XDV10")
        ElseIf (editSupMake.SelectedIndex = 1) Then
            editSupModel.Items.Clear()
            editSupModel.Items.Add("XDV8")
            editSupModel.Items.Add("XDV10")
        Else
            editSupModel.Items.Clear()

        End If
        ' Items.Clear resets SelectedIndex to -1, so index 0 is reselected after the list is
        ' rebuilt. Alignment 0 gives +z and -z; any other alignment gives +x and -x.
        createSupFlowDir.SelectedIndex = 1
        ' createSupFlowRateunit is set to 0 here and again below, just after the flow-rate text of
        ' 1000, so both assignments leave the same index.
        createSupFlowRateunit.SelectedIndex = 0
        createSupThermoStatUnit.SelectedIndex = 0
        createSupSupTempUnit.SelectedIndex = 0
        createSupTempDropUnit.SelectedIndex = 0
        createSupCoolCapUnit.SelectedIndex = 0
        ' The cooling spec starts at index 2 and the name at Sup_Cool_0. SupCool.Def reads a new
        ' spec index but has no line for the name, so the name default always stays.
        createSupCoolSpec.SelectedIndex = 2
        createSupName.Text = "Sup_Cool_0"
        createSupAlign.SelectedIndex = 0
        createSupcoolFreq.SelectedIndex = 0
        createSupCoolFanNum.SelectedIndex = 0
        createsupcoolon.Checked = True
        createSupFlowRate.Text = 1000
        createSupFlowRateunit.SelectedIndex = 0

        If (createSupAlign.SelectedIndex = 0) Then
            createSupFlowDir.Items.Clear()
            createSupFlowDir.Items.Add("+z")
            createSupFlowDir.Items.Add("-z")
        Else
            createSupFlowDir.Items.Clear()
            createSupFlowDir.Items.Add("+x")
            createSupFlowDir.Items.Add("-x")

        End If
        createSupFlowDir.SelectedIndex = 0
        createSupInds.Checked = False

        ' Location index 0 enables the rack number and disables start Y. Any other index does the
        ' reverse.
        createXDVLoc.SelectedIndex = 1
        If createXDVLoc.SelectedIndex = 0 Then
            createXDVStartY.Enabled = False
            createXDVRackNum.Enabled = True
        Else
            createXDVStartY.Enabled = True
            createXDVRackNum.Enabled = False

        End If
        ' The XDV starts at (2, 7, 2), and the XDO and diffuser start at (2, 6, 2), all in unit
        ' index 0, with a 2 by 2 by 2 diffuser. SupCool.Def reads the three Y values and the
        ' diffuser size, but not the X and Z starts.
        createXDVStartX.Text = 2
        createXDVStartZ.Text = 2
        createXDVStartY.Text = 7
        createXDVStartXunit.SelectedIndex = 0
        createXDVStartYunit.SelectedIndex = 0
        createXDVStartZunit.SelectedIndex = 0
        createXDOStartX.Text = 2
        createXDOStartY.Text = 6
        createXDOStartZ.Text = 2

        createXDOStartXunit.SelectedIndex = 0
        createXDOStartYunit.SelectedIndex = 0
        createXDOStartZunit.SelectedIndex = 0

        createDiffStartX.Text = 2
        createDiffStartY.Text = 6
        createDiffStartZ.Text = 2

        createDiffLen.Text = 2
        createDiffWid.Text = 2
        createDiffHgh.Text = 2
        createDiffLenunit.SelectedIndex = 0
        createDiffWidunit.SelectedIndex = 0
        createDiffHghunit.SelectedIndex = 0

        createDiffStartXunit.SelectedIndex = 0
        createDiffStartYunit.SelectedIndex = 0
        createDiffStartZunit.SelectedIndex = 0

        ' The edit-side diffuser size and position units start at index 0, like their create-side
        ' counterparts. SupCool.Def only sets the create-side ones.
        editDiffLenunit.SelectedIndex = 0
        editDiffWidunit.SelectedIndex = 0
        editDiffHghunit.SelectedIndex = 0
        editDiffStartXunit.SelectedIndex = 0
        editDiffStartYunit.SelectedIndex = 0
        editDiffStartZunit.SelectedIndex = 0

        ' The room dimension units start at index 0 in both the create and edit panels. Room.def
        ' may change the create-side indices, and the feet conversion later uses them.
        roomlenUnit.SelectedIndex = 0
        roomwidUnit.SelectedIndex = 0
        roomhghUnit.SelectedIndex = 0

        roomptUnit.SelectedIndex = 0

        editroomlenUnit.SelectedIndex = 0
        editroomWidUnit.SelectedIndex = 0
        editroomHghUnit.SelectedIndex = 0
        editroomptUnit.SelectedIndex = 0
        returnPlenhtunit.SelectedIndex = 0

        totalhtunit.SelectedIndex = 0

        createCabeXUnit.SelectedIndex = 0
        createCableZUnit.SelectedIndex = 0
        createCabelLenunit.SelectedIndex = 0
        createCabelWidunit.SelectedIndex = 0
        createCableOpenunit.SelectedIndex = 0

        crackXUnit.SelectedIndex = 0
        CrackYUnit.SelectedIndex = 0
        crackLenUnit.SelectedIndex = 0
        crackWidUnit.SelectedIndex = 0
        crackHghUnit.SelectedIndex = 0
        curvedDirInput.SelectedIndex = 0
        crackStatus.SelectedIndex = 0
        crackaflowUnit.SelectedIndex = 0
        ' The create CRAC spec list starts at index 3 while the edit one starts at 0. The
        ' heat-rejection unit uses index 6 on both sides, which matches the cpUnit default.
        crackccSpecificInput.SelectedIndex = 3
        heatrejecUnit.SelectedIndex = 6
        supTempUnit.SelectedIndex = 0
        tempdropUnit.SelectedIndex = 0
        createthermotempUnit.SelectedIndex = 0
        createthermotemp.Text = 75
        editCrackXUnit.SelectedIndex = 0
        editCrackYUnit.SelectedIndex = 0
        editCracklenUnit.SelectedIndex = 0
        editCrackWidUnit.SelectedIndex = 0
        editCrackHghUnit.SelectedIndex = 0
        editCrackStatus.SelectedIndex = 0
        editCrackairflowUnit.SelectedIndex = 0
        editCrackCCspec.SelectedIndex = 0
        editCrackHeatRejecUnit.SelectedIndex = 6
        editCrackSupTempUnit.SelectedIndex = 0
        editCrackTempDropUnit.SelectedIndex = 0
        editthermotempUnit.SelectedIndex = 0
        CracFLowType.SelectedIndex = 0
        ' The baffle controls on both panels start at index 0. Baffle.def later sets the
        ' create-side location, plane, units, coordinates and open area.
        baffleLocation.SelectedIndex = 0
        bafflestartXUnit.SelectedIndex = 0
        baffleEndXUnit.SelectedIndex = 0
        bafflestartYUnit.SelectedIndex = 0
        baffleEndYUnit.SelectedIndex = 0
        bafflestartZUnit.SelectedIndex = 0
        baffleEndZUnit.SelectedIndex = 0
        bafflePlane.SelectedIndex = 0
        baffleThermcondInput.SelectedIndex = 0
        baffleOpenAreaUnit.SelectedIndex = 0
        editbaffleLocation.SelectedIndex = 0
        editbafflestartXUnit.SelectedIndex = 0
        editbaffleEndXUnit.SelectedIndex = 0
        editbafflestartYUnit.SelectedIndex = 0
        editbaffleEndYUnit.SelectedIndex = 0
        editbafflestartZUnit.SelectedIndex = 0
        editbaffleEndZUnit.SelectedIndex = 0
        editbaffleThermalCondInput.SelectedIndex = 0
        editBafflePerOpenAreaUnit.SelectedIndex = 0
        editbafflePlane.SelectedIndex = 0
        ' The block type, location and unit selectors on both panels start at index 0. Block.def
        ' overrides the create side, and which of its fields it reads depends on the type it
        ' loads.
        blockLocation.SelectedIndex = 0
        blockType.SelectedIndex = 0
        blockLenUnit.SelectedIndex = 0
        blockWidUnit.SelectedIndex = 0
        blockHghUnit.SelectedIndex = 0
        blockXUnit.SelectedIndex = 0
        blockYUnit.SelectedIndex = 0
        blockZUnit.SelectedIndex = 0
        blockheatgenUnit.SelectedIndex = 0
        blockCylHghUnit.SelectedIndex = 0
        blockXcentUnit.SelectedIndex = 0
        blockYCentUnit.SelectedIndex = 0
        blockZCentUnit.SelectedIndex = 0
        blockRadUnit.SelectedIndex = 0

        editBlockType.SelectedIndex = 0
        editBlockLocation.SelectedIndex = 0
        editblockLenUnit.SelectedIndex = 0
        editblockWidUnit.SelectedIndex = 0
        editblockHghUnit.SelectedIndex = 0
        editblockXDistUnit.SelectedIndex = 0
        editBlockYDistUnit.SelectedIndex = 0
        editblockZDistUnit.SelectedIndex = 0
        editBlockHeatGenUnit.SelectedIndex = 0
        editBlockRadUnit.SelectedIndex = 0
        editBlockHghCylUnit.SelectedIndex = 0
        editBlockXcentUnit.SelectedIndex = 0
        editBlockYcentUnit.SelectedIndex = 0
        editBlockZcentUnit.SelectedIndex = 0
        editBlockSXUnit.SelectedIndex = 0
        editBlockSYUnit.SelectedIndex = 0
        editBlockSZUnit.SelectedIndex = 0
        editblockreglenunit.SelectedIndex = 0
        editBlockHghregUnit.SelectedIndex = 0
        editBlockIrregHghUnit.SelectedIndex = 0
        editBlockIrregXUnit.SelectedIndex = 0
        editBlockIrregYUnit.SelectedIndex = 0
        editBlockIrregZUnit.SelectedIndex = 0
        ' The edit panel starts with the regular polygon option checked and the irregular one
        ' cleared.
        regularPoly.Checked = True
        irregularPoly.Checked = False
        editblockplane.SelectedIndex = 0
        editcylxyplanexunit.SelectedIndex = 0
        editcylxyplaneyunit.SelectedIndex = 0
        editcylxyplanezunit.SelectedIndex = 0
        editcylxyplanerunit.SelectedIndex = 0
        editcylxyplanehunit.SelectedIndex = 0
        editcylyzplanexunit.SelectedIndex = 0
        editcylyzplaneyunit.SelectedIndex = 0
        editcylyzplanezunit.SelectedIndex = 0
        editcylyzplanerunit.SelectedIndex = 0
        editcylyzplanehunit.SelectedIndex = 0

        ' The vent tile position units, alignment and count selector start at index 0. Tile.def
        ' overrides alignment, position, units, open area and color when present.
        tileXUnit.SelectedIndex = 0
        tileZUnit.SelectedIndex = 0
        alignVent.SelectedIndex = 0
        createTileNumber.SelectedIndex = 0

        createTilePOAunit.SelectedIndex = 0
        ' Make index 1 offers only the "New" model. Index 0 lists the vendor tile models.
        createTileMake.SelectedIndex = 1
        If (createTileMake.SelectedIndex = 0) Then
            createTileModel.Items.Clear()
            createTileModel.Items.Add("GrateAire-24")
            createTileModel.Items.Add("GrateAire-24-with-damper")
            createTileModel.Items.Add("Perf800-24")
            createTileModel.Items.Add("Perf800-24-with-damper")
            createTileModel.Items.Add("Perf1000-24")
            createTileModel.Items.Add("Perf1000-24-with-damper")
            createTileModel.Items.Add("Perf1250-24")
            createTileModel.Items.Add("Perf1250-24-with-damper")
            createTileModel.SelectedIndex = 0
        Else
            createTileModel.Items.Clear()
            createTileModel.Items.Add("New")
            createTileModel.SelectedIndex = 0

        End If


        ' The rack create and edit selectors start at index 0 except the temperature-rise unit,
        ' which takes tmUnit.
        RackAlignInput.SelectedIndex = 0
        Racktype.SelectedIndex = 0
        RackXDistUnit.SelectedIndex = 0
        RackZDistUnit.SelectedIndex = 0
        Racklunit.SelectedIndex = 0
        Rackwunit.SelectedIndex = 0
        Rackhunit.SelectedIndex = 0
        RackThermalCond.SelectedIndex = 0
        ' tmUnit is still its default of 0 here because Units.def is read later. The value read
        ' from the file reaches the displayed fields through changetheTempUnit at the end.
        RackTempRiseUnit.SelectedIndex = tmUnit
        RackHeatLoadUnit.SelectedIndex = 0
        RackAirflow.SelectedIndex = 0
        RackAirFlowUnit.SelectedIndex = 0
        createPerofRackFlowunit.SelectedIndex = 0
        editRackAlign.SelectedIndex = 0
        editRacktype.SelectedIndex = 0
        editRackXDistUnit.SelectedIndex = 0
        editRackZDistUnit.SelectedIndex = 0
        editRacklunit.SelectedIndex = 0
        editRackwunit.SelectedIndex = 0
        editRackhunit.SelectedIndex = 0
        editRackThermalCond.SelectedIndex = 0
        createRackExpectRiseunit.SelectedIndex = 0
        editRackTempRiseUnit.SelectedIndex = 0
        editRackHeatLoadUnit.SelectedIndex = 0
        editRackAirflow.SelectedIndex = 0
        editRackAirFlowUnit.SelectedIndex = 0

        ' flag is cleared after the first pass, so these object types are added only once.
        If flag = True Then
            objTypesCreate.Items.Add("CRAC")
            objTypesCreate.Items.Add("ROW OF RACK")
            objTypesCreate.Items.Add("VENT TILES")
            objTypesCreate.Items.Add("BLOCKS")
            objTypesCreate.Items.Add("BAFFLES")
            editobjTypeInput.Items.Add("ROOM")

            ' editsubobjInput gets the room name as it is now, before Room.def may replace
            ' roomName.Text, and only during the first pass guarded by flag.
            editsubobjInput.Items.Add(roomName.Text)

            flag = False


        End If
        createPanel.Visible = False
        ' initGril runs before Grill.def is read, so the file values written into GrillModule
        ' further down land after whatever this call sets.
        initGril()

        Dim curDir, use_dir, def_file, set_file As String

        ' curDir is the process's current directory, but use_dir is replaced two lines later, so
        ' the .def files are not looked up there.
        curDir = System.IO.Directory.GetCurrentDirectory()


        use_dir = curDir

        Dim userdir_str As String

        userdir_str = getUserWorkingDir()
        Call createDir(userdir_str)
        ' The defaults come from CoolSim_Files\CoolSim_Def under the user working folder that
        ' createDir has just been asked to create.
        use_dir = userdir_str & "\CoolSim_Files\CoolSim_Def"

        set_file = userdir_str & "\CoolSim_Files\CoolSim_Set"


        ' The .def files store decimals with a dot whatever the machine's culture is. With this
        ' provider, "12.5" parses as 12.5 even where the current culture uses a comma.
        Dim provider As System.Globalization.NumberFormatInfo
        provider = New System.Globalization.NumberFormatInfo
        provider.NumberDecimalSeparator = "."
        Dim irreg_loc As Integer

        ' When the Def folder is missing, no default file is read, the controls keep the values
        ' set above, and the folder from findDir is created instead.
        If Directory.Exists(use_dir) Then
            def_file = use_dir & "\Units.def"
            If File.Exists(def_file) Then
                ' Only the Units.def read is inside a Try. For this file, a missing line or a
                ' non-numeric value ends in the Catch with the reinstall message.
                Try
                    ' Units.def is positional, one value per line: ldUnit, cpUnit, frUnit,
                    ' presUnit, pwUnit, tileszId, tmUnit, velUnit.
                    Using stream As System.IO.StreamReader = New System.IO.StreamReader(def_file)
                    ' Each line is converted implicitly from text into the Integer field, so the
                    ' file must hold plain integers in the order of these eight lines.
                    ldUnit = stream.ReadLine()
                    cpUnit = stream.ReadLine()
                    frUnit = stream.ReadLine()
                    presUnit = stream.ReadLine()
                    pwUnit = stream.ReadLine()
                    tileszId = stream.ReadLine()
                    tmUnit = stream.ReadLine()
                    velUnit = stream.ReadLine()
                    End Using
                Catch ex As Exception
                    ' The Exit Sub leaves before the splash is closed and before firsttime is
                    ' cleared, so a later call to this handler still runs the first-load steps.
                    MsgBox(" Please reinstall CoolSim " & getVersionString() & " with proper Administrative privileges ", MsgBoxStyle.Critical, "CoolSim")
                    Dim loginFrm As New CoolSimLoginForm
                    loginFrm = System.Windows.Forms.Application.OpenForms("CoolSimLoginForm")
                    loginFrm.Dispose()
                    Exit Sub
                End Try

            End If
            tileszId = 0
            If tileszId = 0 Then
                TILE_SIZE = 2
                mmTile.Checked = False
                ftTile.Checked = True
            Else
                TILE_SIZE = returntofeetindex(600, 4)
                mmTile.Checked = True
                ftTile.Checked = False
            End If

            def_file = use_dir & "\Room.def"


            If File.Exists(def_file) Then


                ' Room.def layout: eight skipped lines, then the name, four dimensions parsed with
                ' the dot provider, four unit indices, an ARGB color, the grid layout, the x and z
                ' tile offsets each followed by its unit, and the snap flag.
                Dim stream As System.IO.StreamReader = New System.IO.StreamReader(def_file)


                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                roomName.Text = stream.ReadLine()
                roomLength.Text = Convert.ToDouble(stream.ReadLine(), provider)
                roomWidth.Text = Convert.ToDouble(stream.ReadLine(), provider)
                roomHeight.Text = Convert.ToDouble(stream.ReadLine(), provider)
                roomplenThick.Text = Convert.ToDouble(stream.ReadLine(), provider)

                ' Each index read here must be less than its combo box's item count, or the
                ' assignment throws ArgumentOutOfRangeException and the Load handler stops.
                roomlenUnit.SelectedIndex = stream.ReadLine()
                roomwidUnit.SelectedIndex = stream.ReadLine()
                roomhghUnit.SelectedIndex = stream.ReadLine()
                roomptUnit.SelectedIndex = stream.ReadLine()
                ' Colors are stored as one ARGB integer per line.
                createroomColor.BackColor = Color.FromArgb(stream.ReadLine())
                createGridLayout.SelectedIndex = stream.ReadLine()
                ' The tile offsets and their units go into form fields, not controls, and are
                ' copied into objRoom after InitTheCreateValues.
                tilexoffset = Convert.ToDouble(stream.ReadLine(), provider)
                tilexoffsetunit = stream.ReadLine()
                tilezoffset = Convert.ToDouble(stream.ReadLine(), provider)
                tilezoffsetunit = stream.ReadLine()
                ' The snap flag is taken from the line text, so that line must read True or False.
                DO_TILE_SNAP = stream.ReadLine()

                ' Menu items 27 to 31 follow the layout index one-to-one here. The Select after
                ' InitTheCreateValues resets them.
                Select Case createGridLayout.SelectedIndex
                    Case 0
                        MenuItem27.Checked = True
                        MenuItem28.Checked = False
                        MenuItem29.Checked = False
                        MenuItem30.Checked = False
                        MenuItem31.Checked = False
                    Case 1
                        MenuItem27.Checked = False
                        MenuItem28.Checked = True
                        MenuItem29.Checked = False
                        MenuItem30.Checked = False
                        MenuItem31.Checked = False
                    Case 2
                        MenuItem27.Checked = False
                        MenuItem28.Checked = False
                        MenuItem29.Checked = True
                        MenuItem30.Checked = False
                        MenuItem31.Checked = False
                    Case 3
                        MenuItem27.Checked = False
                        MenuItem28.Checked = False
                        MenuItem29.Checked = False
                        MenuItem30.Checked = True
                        MenuItem31.Checked = False
                    Case 4
                        MenuItem27.Checked = False
                        MenuItem28.Checked = False
                        MenuItem29.Checked = False
                        MenuItem30.Checked = False
                        MenuItem31.Checked = True
                End Select

                stream.Close()
            End If

            def_file = use_dir & "\SupCool.Def"


            If File.Exists(def_file) Then


                ' SupCool.Def layout: eight skipped lines, the alignment, count, thermostat and
                ' its unit, flow direction, cooling spec, on flag, flow rate, temperature drop,
                ' supply temperature and capacity with their units. The LoadCurve1 block, the make
                ' and model, and the XDV, XDO and diffuser positions follow, then color,
                ' independent flag, flow direction, fan count and two frequency lines.
                Dim stream As System.IO.StreamReader = New System.IO.StreamReader(def_file)


                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()

                createSupAlign.SelectedIndex = stream.ReadLine()

                ' The count text and, further down, the capacity text are used as written with no
                ' number parsing, so these two lines keep whatever number format the file holds.
                createSupNum.Text = stream.ReadLine()
                createSupThermoStat.Text = Convert.ToDouble(stream.ReadLine(), provider)
                createSupThermoStatUnit.SelectedIndex = stream.ReadLine()
                createSupFlowDir.SelectedIndex = stream.ReadLine()
                createSupCoolSpec.SelectedIndex = stream.ReadLine()
                ' The on flag is parsed from the line text, so the line must read True or False.
                ' The same holds for the stacked and independent flags below.
                createsupcoolon.Checked = stream.ReadLine()
                createSupFlowRate.Text = Convert.ToDouble(stream.ReadLine(), provider)
                createSupFlowRateunit.SelectedIndex = stream.ReadLine()
                createSupTempDrop.Text = Convert.ToDouble(stream.ReadLine(), provider)
                createSupTempDropUnit.SelectedIndex = stream.ReadLine()
                createSupSupTemp.Text = Convert.ToDouble(stream.ReadLine(), provider)
                createSupSupTempUnit.SelectedIndex = stream.ReadLine()
                createSupCoolCap.Text = stream.ReadLine()
                createSupCoolCapUnit.SelectedIndex = stream.ReadLine()


                ' SupCool.Def holds the count and method before the flow rate. CRAC.def stores the
                ' count, the flow rate and its unit, and then the method. The two readers are not
                ' interchangeable.
                LoadCurve1.num = stream.ReadLine()
                LoadCurve1.method = stream.ReadLine()
                LoadCurve1.flowRate = Convert.ToDouble(stream.ReadLine(), provider)
                LoadCurve1.flowRateUnit = stream.ReadLine()
                LoadCurve1.tstat = Convert.ToDouble(stream.ReadLine(), provider)
                LoadCurve1.tstatu = stream.ReadLine()
                LoadCurve1.retu = stream.ReadLine()
                LoadCurve1.tempu = stream.ReadLine()
                LoadCurve1.dropu = stream.ReadLine()
                LoadCurve1.heatu = stream.ReadLine()

                ' The arrays are sized from the count read from the file, using the same n+1 rule.
                ' Each row takes nine lines: five values, then the atu, hru, stu and tdu units.
                ReDim LoadCurve1.data1(LoadCurve1.num)
                ReDim LoadCurve1.data2(LoadCurve1.num)
                ReDim LoadCurve1.data3(LoadCurve1.num)
                ReDim LoadCurve1.data4(LoadCurve1.num)
                ReDim LoadCurve1.data5(LoadCurve1.num)
                ReDim LoadCurve1.atu(LoadCurve1.num)
                ReDim LoadCurve1.hru(LoadCurve1.num)
                ReDim LoadCurve1.stu(LoadCurve1.num)
                ReDim LoadCurve1.tdu(LoadCurve1.num)

                For i As Integer = 0 To LoadCurve1.num - 1
                    LoadCurve1.data1(i) = Convert.ToDouble(stream.ReadLine(), provider)
                    LoadCurve1.data2(i) = Convert.ToDouble(stream.ReadLine(), provider)
                    LoadCurve1.data3(i) = Convert.ToDouble(stream.ReadLine(), provider)
                    LoadCurve1.data4(i) = Convert.ToDouble(stream.ReadLine(), provider)
                    LoadCurve1.data5(i) = Convert.ToDouble(stream.ReadLine(), provider)
                    LoadCurve1.atu(i) = stream.ReadLine()
                    LoadCurve1.hru(i) = stream.ReadLine()
                    LoadCurve1.stu(i) = stream.ReadLine()
                    LoadCurve1.tdu(i) = stream.ReadLine()
                Next

                ' The model list has to be rebuilt from the make before the saved model index is
                ' applied. Setting SelectedIndex past the list end throws. Make 0 lists XDV8 and
                ' XDV10, make 1 lists XDO16 and XDO20, and any other make leaves createSupModel
                ' empty.
                createSupMake.SelectedIndex = stream.ReadLine()
                ' The edit-side make follows the create-side make, and both model lists are
                ' rebuilt together for makes 0 and 1.
                editSupMake.SelectedIndex = createSupMake.SelectedIndex
                If (createSupMake.SelectedIndex = 0) Then
                    createSupModel.Items.Clear()
                    createSupModel.Items.Add("XDV8")
                    createSupModel.Items.Add("XDV10")
                    editSupModel.Items.Clear()
                    editSupModel.Items.Add("XDV8")
                    editSupModel.Items.Add("XDV10")
                ElseIf (createSupMake.SelectedIndex = 1) Then
                    createSupModel.Items.Clear()
                    createSupModel.Items.Add("XDO16")
                    createSupModel.Items.Add("XDO20")
                    editSupModel.Items.Clear()
                    editSupModel.Items.Add("XDO16")
                    editSupModel.Items.Add("XDO20")
                Else
                    createSupModel.Items.Clear()
                End If

                createSupModel.SelectedIndex = stream.ReadLine()
                editSupModel.SelectedIndex = createSupModel.SelectedIndex
                ' The XDV location index is taken from the file. The enable and disable step for
                ' start Y and rack number further up ran once with index 1 and is not repeated by
                ' this method.
                createXDVLoc.SelectedIndex = stream.ReadLine()
                createXDVstacked.Checked = stream.ReadLine()
                createXDVStartY.Text = Convert.ToDouble(stream.ReadLine(), provider)
                createXDVStartXunit.SelectedIndex = stream.ReadLine()
                createXDVStartYunit.SelectedIndex = stream.ReadLine()
                createXDVStartZunit.SelectedIndex = stream.ReadLine()
                createXDOStartY.Text = Convert.ToDouble(stream.ReadLine(), provider)
                createXDOStartXunit.SelectedIndex = stream.ReadLine()
                createXDOStartYunit.SelectedIndex = stream.ReadLine()
                createXDOStartZunit.SelectedIndex = stream.ReadLine()
                createDiffStartY.Text = Convert.ToDouble(stream.ReadLine(), provider)
                createDiffStartXunit.SelectedIndex = stream.ReadLine()
                createDiffStartYunit.SelectedIndex = stream.ReadLine()
                createDiffStartZunit.SelectedIndex = stream.ReadLine()
                createDiffLen.Text = Convert.ToDouble(stream.ReadLine(), provider)
                createDiffWid.Text = Convert.ToDouble(stream.ReadLine(), provider)
                createDiffHgh.Text = Convert.ToDouble(stream.ReadLine(), provider)
                createDiffLenunit.SelectedIndex = stream.ReadLine()
                createDiffWidunit.SelectedIndex = stream.ReadLine()
                createDiffHghunit.SelectedIndex = stream.ReadLine()

                createSupColor.BackColor = Color.FromArgb(stream.ReadLine())
                createSupInds.Checked = stream.ReadLine()
                ' The flow direction index appears a second time in the file. This later line is
                ' the one that remains in createSupFlowDir, and it must also be within the current
                ' list.
                createSupFlowDir.SelectedIndex = stream.ReadLine()
                createSupCoolFanNum.SelectedIndex = stream.ReadLine()
                createSupcoolFreq.SelectedIndex = stream.ReadLine()

                ' The frequency index is read twice in a row. The second line is the one that
                ' stays, and both lines must be present for the reads to stay aligned with the
                ' file.
                createSupcoolFreq.SelectedIndex = stream.ReadLine()

                stream.Close()
            Else
                ' With no SupCool.Def, make 0 is used and only the create-side model list is
                ' filled.
                createSupMake.SelectedIndex = 0
                If (createSupMake.SelectedIndex = 0) Then
                    createSupModel.Items.Clear()
                    createSupModel.Items.Add("XDV8")
                    createSupModel.Items.Add("XDV10")
                ElseIf (createSupMake.SelectedIndex = 1) Then
                    createSupModel.Items.Clear()
                    createSupModel.Items.Add("XDO16")
                    createSupModel.Items.Add("XDO20")
                Else
                    createSupModel.Items.Clear()
                End If

            End If
            ' CRAC.def skips nine header lines, one more than Room.def and SupCool.Def.
            def_file = use_dir & "\CRAC.def"

            If File.Exists(def_file) Then


                ' CRAC.def layout: nine skipped lines, the user-library type, name and heat id,
                ' the location, the position and size with five units, then the status, vane
                ' state, flow type and front direction. The curved-direction lines come next only
                ' when the vane option is checked. Airflow, spec, heat rejection, temperature drop
                ' and supply temperature with their units follow, then LoadCurve, LoadSpec, color
                ' and the two library spec groups.
                Dim stream As System.IO.StreamReader = New System.IO.StreamReader(def_file)
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()


                ' The library type, name and heat id are assigned directly from the line text into
                ' CracUserLibModule.
                CracUserLibModule.libType = stream.ReadLine()
                CracUserLibModule.libName = stream.ReadLine()

                CracUserLibModule.heat_id = stream.ReadLine()


                ' crac_Loc is read before the position fields and is not parsed with the dot
                ' provider.
                crac_Loc = stream.ReadLine()


                crackX.Text = Convert.ToDouble(stream.ReadLine(), provider)
                crackY.Text = Convert.ToDouble(stream.ReadLine(), provider)
                crackLength.Text = Convert.ToDouble(stream.ReadLine(), provider)
                crackWidth.Text = Convert.ToDouble(stream.ReadLine(), provider)
                crackHeight.Text = Convert.ToDouble(stream.ReadLine(), provider)

                ' These five unit indices, and the status index after them, have the same
                ' item-count limit as the other SelectedIndex reads.
                crackXUnit.SelectedIndex = stream.ReadLine()
                CrackYUnit.SelectedIndex = stream.ReadLine()
                crackLenUnit.SelectedIndex = stream.ReadLine()
                crackWidUnit.SelectedIndex = stream.ReadLine()
                crackHghUnit.SelectedIndex = stream.ReadLine()
                crackStatus.SelectedIndex = stream.ReadLine()

                ' The CheckState is stored as its integer value. When the vane option is checked,
                ' the file carries extra lines: a direction count, that many direction names and
                ' the selected direction. When it is unchecked, those lines are absent. The file
                ' layout therefore depends on this flag.
                VaneselectionBttn.CheckState = stream.ReadLine()

                createCRACflowType.SelectedIndex = stream.ReadLine()
                createFrontflowDir.SelectedItem = stream.ReadLine()
                If VaneselectionBttn.Checked Then
                    curvedDirInput.Items.Clear()
                    Dim dirCount As Integer
                    dirCount = stream.ReadLine()
                    ' With a count of 0 the loop does not run and the direction list stays empty.
                    ' The selected-direction line is still read next.
                    For i As Integer = 0 To dirCount - 1
                        curvedDirInput.Items.Add(stream.ReadLine())
                    Next
                    curvedDirInput.SelectedItem = stream.ReadLine()
                End If

                ' The airflow, heat-rejection, temperature-drop and supply-temperature values are
                ' parsed with the dot provider, and each is followed by its unit index line.
                crackaflowInput.Text = Convert.ToDouble(stream.ReadLine(), provider)
                crackaflowUnit.SelectedIndex = stream.ReadLine()
                crackccSpecificInput.SelectedIndex = stream.ReadLine()
                heatrejecInput.Text = Convert.ToDouble(stream.ReadLine(), provider)
                heatrejecUnit.SelectedIndex = stream.ReadLine()
                temdropInput.Text = Convert.ToDouble(stream.ReadLine(), provider)
                tempdropUnit.SelectedIndex = stream.ReadLine()
                supTempInput.Text = Convert.ToDouble(stream.ReadLine(), provider)
                supTempUnit.SelectedIndex = stream.ReadLine()

                ' The file's curve replaces the built-in LoadCurve defaults set earlier, and
                ' SetPcurveforCRAC below then works from these values.
                LoadCurve.num = stream.ReadLine()
                LoadCurve.flowRate = Convert.ToDouble(stream.ReadLine(), provider)
                LoadCurve.flowRateUnit = stream.ReadLine()
                LoadCurve.method = stream.ReadLine()
                LoadCurve.tstat = Convert.ToDouble(stream.ReadLine(), provider)
                LoadCurve.tstatu = stream.ReadLine()
                LoadCurve.retu = stream.ReadLine()
                LoadCurve.tempu = stream.ReadLine()
                LoadCurve.dropu = stream.ReadLine()
                LoadCurve.heatu = stream.ReadLine()

                ReDim LoadCurve.data1(LoadCurve.num)
                ReDim LoadCurve.data2(LoadCurve.num)
                ReDim LoadCurve.data3(LoadCurve.num)
                ReDim LoadCurve.data4(LoadCurve.num)
                ReDim LoadCurve.data5(LoadCurve.num)
                ReDim LoadCurve.atu(LoadCurve.num)
                ReDim LoadCurve.hru(LoadCurve.num)
                ReDim LoadCurve.stu(LoadCurve.num)
                ReDim LoadCurve.tdu(LoadCurve.num)

                ' Each row takes nine lines, five values then four unit indices, so a curve with
                ' num 4 spans 36 lines.
                For i As Integer = 0 To LoadCurve.num - 1
                    LoadCurve.data1(i) = Convert.ToDouble(stream.ReadLine(), provider)
                    LoadCurve.data2(i) = Convert.ToDouble(stream.ReadLine(), provider)
                    LoadCurve.data3(i) = Convert.ToDouble(stream.ReadLine(), provider)
                    LoadCurve.data4(i) = Convert.ToDouble(stream.ReadLine(), provider)
                    LoadCurve.data5(i) = Convert.ToDouble(stream.ReadLine(), provider)
                    LoadCurve.atu(i) = stream.ReadLine()
                    LoadCurve.hru(i) = stream.ReadLine()
                    LoadCurve.stu(i) = stream.ReadLine()
                    LoadCurve.tdu(i) = stream.ReadLine()
                Next


                ' inlets


                LoadSpec.inlet_num = stream.ReadLine()
                LoadSpec.inlet_len = Convert.ToDouble(stream.ReadLine(), provider)
                LoadSpec.inlet_wid = Convert.ToDouble(stream.ReadLine(), provider)
                LoadSpec.inlet_lenu = stream.ReadLine()
                LoadSpec.inlet_widu = stream.ReadLine()
                ReDim LoadSpec.inlet_offx(LoadSpec.inlet_num)
                ReDim LoadSpec.inlet_offxu(LoadSpec.inlet_num)
                ReDim LoadSpec.inlet_offz(LoadSpec.inlet_num)

                ReDim LoadSpec.inlet_offzu(LoadSpec.inlet_num)

                ' Each inlet takes four lines: x offset, x unit, z offset, z unit. Outlets below
                ' follow the same pattern.
                For i As Integer = 0 To LoadSpec.inlet_num - 1
                    LoadSpec.inlet_offx(i) = Convert.ToDouble(stream.ReadLine(), provider)
                    LoadSpec.inlet_offxu(i) = stream.ReadLine()
                    LoadSpec.inlet_offz(i) = Convert.ToDouble(stream.ReadLine(), provider)
                    LoadSpec.inlet_offzu(i) = stream.ReadLine()

                Next
                'Outlet data

                LoadSpec.outlet_num = stream.ReadLine()
                LoadSpec.outlet_len = Convert.ToDouble(stream.ReadLine(), provider)
                LoadSpec.outlet_wid = Convert.ToDouble(stream.ReadLine(), provider)
                LoadSpec.outlet_lenu = stream.ReadLine()
                LoadSpec.outlet_widu = stream.ReadLine()
                ReDim LoadSpec.outlet_offx(LoadSpec.outlet_num)
                ReDim LoadSpec.outlet_offxu(LoadSpec.outlet_num)
                ReDim LoadSpec.outlet_offz(LoadSpec.outlet_num)

                ReDim LoadSpec.outlet_offzu(LoadSpec.outlet_num)

                For i As Integer = 0 To LoadSpec.outlet_num - 1
                    LoadSpec.outlet_offx(i) = Convert.ToDouble(stream.ReadLine(), provider)
                    LoadSpec.outlet_offxu(i) = stream.ReadLine()
                    LoadSpec.outlet_offz(i) = Convert.ToDouble(stream.ReadLine(), provider)
                    LoadSpec.outlet_offzu(i) = stream.ReadLine()

                Next

                createCrackColor.BackColor = Color.FromArgb(stream.ReadLine())


                ' CracLibSpeciModule takes four lines and CracSpeciModule three, in this order.
                CracLibSpeciModule.libcool = stream.ReadLine()
                CracLibSpeciModule.libtempdrop = stream.ReadLine()
                CracLibSpeciModule.libperform = stream.ReadLine()
                CracLibSpeciModule.libsuptemp = stream.ReadLine()


                CracSpeciModule.libcool = stream.ReadLine()
                CracSpeciModule.libtempdrop = stream.ReadLine()
                CracSpeciModule.libsuptemp = stream.ReadLine()

                stream.Close()
            End If

            ' This runs whether or not CRAC.def exists, using either the built-in LoadCurve
            ' defaults or the values read above.
            SetPcurveforCRAC()

            ' Cable.def skips nine header lines.
            def_file = use_dir & "\Cable.def"

            If File.Exists(def_file) Then


                ' Cable.def layout: nine skipped lines, then length, width and the x and z
                ' distances as dot-parsed numbers, five unit indices, the open value as raw text
                ' and an ARGB color.
                Dim stream As System.IO.StreamReader = New System.IO.StreamReader(def_file)


                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                createCabelLen.Text = Convert.ToDouble(stream.ReadLine(), provider)
                createCabelWid.Text = Convert.ToDouble(stream.ReadLine(), provider)
                CreateCabelXDist.Text = Convert.ToDouble(stream.ReadLine(), provider)
                createCableZDist.Text = Convert.ToDouble(stream.ReadLine(), provider)
                createCabelLenunit.SelectedIndex = stream.ReadLine()
                createCabelWidunit.SelectedIndex = stream.ReadLine()
                createCabeXUnit.SelectedIndex = stream.ReadLine()
                createCableZUnit.SelectedIndex = stream.ReadLine()
                createCableOpenunit.SelectedIndex = stream.ReadLine()
                ' The open value goes into the text box unparsed, unlike the four distances above.
                createCableOpen.Text = stream.ReadLine()
                createCableColor.BackColor = Color.FromArgb(stream.ReadLine())
                stream.Close()
            End If
            ' Grill.def skips twelve header lines.
            def_file = use_dir & "\Grill.def"
            If File.Exists(def_file) Then


                ' Grill.def layout: twelve skipped lines, then length and width, their two units,
                ' the open-area value and an ARGB color, all stored in GrillModule, not in
                ' controls.
                Dim stream As System.IO.StreamReader = New System.IO.StreamReader(def_file)
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()

                GrillModule.lenh = Convert.ToDouble(stream.ReadLine(), provider)
                GrillModule.widh = Convert.ToDouble(stream.ReadLine(), provider)
                GrillModule.lunit = stream.ReadLine()
                GrillModule.wunit = stream.ReadLine()
                GrillModule.peropenAreainput = Convert.ToDouble(stream.ReadLine(), provider)
                GrillModule.clr = Color.FromArgb(stream.ReadLine())
                stream.Close()
            End If
            def_file = use_dir & "\Rack.def"

            If File.Exists(def_file) Then


                ' Rack.def layout: eight skipped lines, the alignment, count, cable-under-rack
                ' flag, flow percent, airflow, size and position, units, airflow type, CheckState,
                ' rack type, thermal option, heat load, expected rise and temperature rise with
                ' units, and color. The CreateRackModule fields and the loadrack block follow.
                Dim stream As System.IO.StreamReader = New System.IO.StreamReader(def_file)
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                RackAlignInput.SelectedIndex = stream.ReadLine()

                RackNum.Text = stream.ReadLine()
                ' The flag is parsed from the text True or False.
                createCableUnderRack.Checked = stream.ReadLine()

                createPerofRackFlow.Text = Convert.ToDouble(stream.ReadLine(), provider)

                createPerofRackFlowunit.SelectedIndex = stream.ReadLine()

                RackAirFlowInput.Text = Convert.ToDouble(stream.ReadLine(), provider)

                RackAirFlowUnit.SelectedIndex = stream.ReadLine()

                RackLen.Text = Convert.ToDouble(stream.ReadLine(), provider)
                RackWid.Text = Convert.ToDouble(stream.ReadLine(), provider)
                RackHgh.Text = Convert.ToDouble(stream.ReadLine(), provider)
                RackXDistInput.Text = Convert.ToDouble(stream.ReadLine(), provider)
                RackZDistInput.Text = Convert.ToDouble(stream.ReadLine(), provider)
                Racklunit.SelectedIndex = stream.ReadLine()
                Rackwunit.SelectedIndex = stream.ReadLine()
                Rackhunit.SelectedIndex = stream.ReadLine()
                RackXDistUnit.SelectedIndex = stream.ReadLine()
                RackZDistUnit.SelectedIndex = stream.ReadLine()
                RackAirflow.SelectedIndex = stream.ReadLine()

                ' A CheckState line holds 0 for Unchecked, 1 for Checked or 2 for Indeterminate.
                ' Any other number makes the assignment throw.
                createindividualRack.CheckState = stream.ReadLine()
                Racktype.SelectedIndex = stream.ReadLine()

                RackThermalCond.SelectedIndex = stream.ReadLine()
                RackHeatLoadInput.Text = Convert.ToDouble(stream.ReadLine(), provider)
                RackHeatLoadUnit.SelectedIndex = stream.ReadLine()

                createRackExpectRise.Text = Convert.ToDouble(stream.ReadLine(), provider)
                createRackExpectRiseunit.SelectedIndex = stream.ReadLine()
                RackTempRiseInput.Text = Convert.ToDouble(stream.ReadLine(), provider)
                RackTempRiseUnit.SelectedIndex = stream.ReadLine()

                RackColor.BackColor = Color.FromArgb(stream.ReadLine())

                ' The CreateRackModule make, model, VED and size fields are assigned straight from
                ' the line text, with no dot-provider parsing.
                CreateRackModule.createrackMake = stream.ReadLine()
                CreateRackModule.createrackModel = stream.ReadLine()
                CreateRackModule.createrackVED = stream.ReadLine()
                CreateRackModule.createrackVEDLength = stream.ReadLine()
                CreateRackModule.createrackVEDLengthUnit = stream.ReadLine()

                CreateRackModule.createRacklid = stream.ReadLine()
                CreateRackModule.createRacklidU = stream.ReadLine()
                CreateRackModule.createRackwid = stream.ReadLine()
                CreateRackModule.createRackwidU = stream.ReadLine()
                CreateRackModule.createRackhid = stream.ReadLine()
                CreateRackModule.createRackhidU = stream.ReadLine()

                ' The rack entry count sets both the array sizes and the number of four-line
                ' groups, so a count of 3 reads 12 lines after lcu and wcu.
                loadrack.num = stream.ReadLine()

                loadrack.indCable = stream.ReadLine()

                loadrack.lcu = stream.ReadLine()
                loadrack.wcu = stream.ReadLine()
                ReDim loadrack.cable(loadrack.num)
                ReDim loadrack.perflow(loadrack.num)
                ReDim loadrack.lofcab(loadrack.num)
                ReDim loadrack.wofcab(loadrack.num)

                ' Each rack entry takes four lines: cable flag, flow percent, cable-cutout length,
                ' cable-cutout width.
                For i As Integer = 0 To loadrack.num - 1
                    loadrack.cable(i) = stream.ReadLine()
                    loadrack.perflow(i) = Convert.ToDouble(stream.ReadLine(), provider)
                    loadrack.lofcab(i) = Convert.ToDouble(stream.ReadLine(), provider)
                    loadrack.wofcab(i) = Convert.ToDouble(stream.ReadLine(), provider)

                Next
                stream.Close()
            End If


            def_file = use_dir & "\Tile.def"


            If File.Exists(def_file) Then

                ' Tile.def layout: eight skipped lines, then alignment, count as raw text, x and z
                ' distances, their units, the individual-tile CheckState, the open-area text and
                ' unit, and an ARGB color.
                Dim stream2 As System.IO.StreamReader = New System.IO.StreamReader(def_file)

                stream2.ReadLine()
                stream2.ReadLine()
                stream2.ReadLine()
                stream2.ReadLine()
                stream2.ReadLine()
                stream2.ReadLine()
                stream2.ReadLine()
                stream2.ReadLine()

                alignVent.SelectedIndex = stream2.ReadLine()

                tilesNum.Text = stream2.ReadLine()

                tileXDist.Text = Convert.ToDouble(stream2.ReadLine(), provider)
                tileZDist.Text = Convert.ToDouble(stream2.ReadLine(), provider)
                tileXUnit.SelectedIndex = stream2.ReadLine()
                tileZUnit.SelectedIndex = stream2.ReadLine()
                createindividualtile.CheckState = stream2.ReadLine()
                createTilePOA.Text = stream2.ReadLine()
                createTilePOAunit.SelectedIndex = stream2.ReadLine()
                createTileColor.BackColor = Color.FromArgb(stream2.ReadLine())
                stream2.Close()

            End If

            def_file = use_dir & "\Block.def"

            If File.Exists(def_file) Then


                ' Block.def layout: eight skipped lines, then location, type and create_bl_loc,
                ' followed by the type-specific part and the common tail.
                Dim stream As System.IO.StreamReader = New System.IO.StreamReader(def_file)

                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()

                blockLocation.SelectedIndex = stream.ReadLine()
                blockType.SelectedIndex = stream.ReadLine()
                ' create_bl_loc is read after the type and is not otherwise used in this method.
                create_bl_loc = stream.ReadLine()

                ' The block file's layout depends on blockType. Type 0 has twelve box lines. Type
                ' 1 has a vertical flag followed by ten cylinder lines, or a plane index and ten
                ' lines for plane 0 or 1. Type 2 has a polygon kind followed by its own fields.
                ' All types end with the same five lines: heat, heat unit, flow unit, flow and
                ' color.
                If (blockType.SelectedIndex = 0) Then
                    blockLen.Text = Convert.ToDouble(stream.ReadLine(), provider)

                    blockWid.Text = Convert.ToDouble(stream.ReadLine(), provider)
                    blockHgh.Text = Convert.ToDouble(stream.ReadLine(), provider)

                    blockXDist.Text = Convert.ToDouble(stream.ReadLine(), provider)
                    blockYDist.Text = Convert.ToDouble(stream.ReadLine(), provider)
                    blockZDist.Text = Convert.ToDouble(stream.ReadLine(), provider)


                    blockLenUnit.SelectedIndex = stream.ReadLine()
                    blockWidUnit.SelectedIndex = stream.ReadLine()
                    blockHghUnit.SelectedIndex = stream.ReadLine()

                    blockXUnit.SelectedIndex = stream.ReadLine()
                    blockYUnit.SelectedIndex = stream.ReadLine()
                    blockZUnit.SelectedIndex = stream.ReadLine()

                End If
                If (blockType.SelectedIndex = 1) Then
                    'vertical 

                    cylBlock1.vert = stream.ReadLine()
                    ' cylBlock1.vert is parsed from the text True or False. Exactly one of the two
                    ' tests below matches it, so either the vertical lines or the plane lines are
                    ' read.
                    If cylBlock1.vert = True Then

                        blockCylHgh.Text = Convert.ToDouble(stream.ReadLine(), provider)
                        blockXCent.Text = Convert.ToDouble(stream.ReadLine(), provider)
                        blockYcent.Text = Convert.ToDouble(stream.ReadLine(), provider)
                        blockZCent.Text = Convert.ToDouble(stream.ReadLine(), provider)
                        blockRad.Text = Convert.ToDouble(stream.ReadLine(), provider)
                        blockCylHghUnit.SelectedIndex = stream.ReadLine()
                        blockXcentUnit.SelectedIndex = stream.ReadLine()
                        blockYCentUnit.SelectedIndex = stream.ReadLine()
                        blockZCentUnit.SelectedIndex = stream.ReadLine()
                        blockRadUnit.SelectedIndex = stream.ReadLine()
                    End If

                    If (cylBlock1.vert = False) Then
                        ' horizontal

                        cylBlock1.plane = stream.ReadLine()
                        ' A plane other than 0 or 1 reads no coordinate lines at all.
                        If cylBlock1.plane = 0 Then
                            xyplanecyl.cylxyplanexinput = Convert.ToDouble(stream.ReadLine(), provider)
                            xyplanecyl.cylxyplaneyinput = Convert.ToDouble(stream.ReadLine(), provider)
                            xyplanecyl.cylxyplanezinput = Convert.ToDouble(stream.ReadLine(), provider)
                            xyplanecyl.cylxyplanerinput = Convert.ToDouble(stream.ReadLine(), provider)
                            xyplanecyl.cylxyplanehinput = Convert.ToDouble(stream.ReadLine(), provider)
                            xyplanecyl.cylxyplanexunit = stream.ReadLine()
                            xyplanecyl.cylxyplaneyunit = stream.ReadLine()
                            xyplanecyl.cylxyplanezunit = stream.ReadLine()
                            xyplanecyl.cylxyplanerunit = stream.ReadLine()
                            xyplanecyl.cylxyplanehunit = stream.ReadLine()

                        End If
                        If cylBlock1.plane = 1 Then
                            yzplanecyl.cylyzplanexinput = Convert.ToDouble(stream.ReadLine(), provider)
                            yzplanecyl.cylyzplaneyinput = Convert.ToDouble(stream.ReadLine(), provider)
                            yzplanecyl.cylyzplanezinput = Convert.ToDouble(stream.ReadLine(), provider)
                            yzplanecyl.cylyzplanerinput = Convert.ToDouble(stream.ReadLine(), provider)
                            yzplanecyl.cylyzplanehinput = Convert.ToDouble(stream.ReadLine(), provider)
                            yzplanecyl.cylyzplanexunit = stream.ReadLine()
                            yzplanecyl.cylyzplaneyunit = stream.ReadLine()
                            yzplanecyl.cylyzplanezunit = stream.ReadLine()
                            yzplanecyl.cylyzplanerunit = stream.ReadLine()
                            yzplanecyl.cylyzplanehunit = stream.ReadLine()

                        End If
                    End If

                End If

                If (blockType.SelectedIndex = 2) Then

                    ' For irreg_loc 0, the regular polygon takes twelve lines: check, side count,
                    ' height, side length, x, y and z of the start, three start units, then the
                    ' height and length units. A value other than 0 or 1 reads nothing here, and
                    ' the tail follows directly.
                    irreg_loc = stream.ReadLine()
                    ' An irregular polygon stores check, height, height unit and vertex count,
                    ' then seven lines per vertex: label, x, y, z and three units. Example: three
                    ' vertices give 8 + 3 + 1 + 4 + 21 + 5 = 42 lines in the whole file.
                    If irreg_loc = 0 Then

                        createregularPoly.Checked = stream.ReadLine()
                        BlocknumSides.Text = stream.ReadLine()
                        blockReghgh.Text = Convert.ToDouble(stream.ReadLine(), provider)
                        blockreglen.Text = Convert.ToDouble(stream.ReadLine(), provider)
                        blockstartX.Text = Convert.ToDouble(stream.ReadLine(), provider)
                        BlockstartY.Text = Convert.ToDouble(stream.ReadLine(), provider)
                        BlockstartZ.Text = Convert.ToDouble(stream.ReadLine(), provider)
                        BlockSXUnit.SelectedIndex = stream.ReadLine()
                        BlockSYUnit.SelectedIndex = stream.ReadLine()
                        BlockSZUnit.SelectedIndex = stream.ReadLine()
                        BlockHghregUnit.SelectedIndex = stream.ReadLine()
                        blockreglenunit.SelectedIndex = stream.ReadLine()
                    End If
                    If irreg_loc = 1 Then
                        createirregularPoly.Checked = stream.ReadLine()
                        BlockIrregHgh.Text = Convert.ToDouble(stream.ReadLine(), provider)

                        BlockIrregHghUnit.SelectedIndex = stream.ReadLine()

                        irreg_num = stream.ReadLine()
                        ' Each array gets irreg_num + 1 slots. A count of 0 leaves the list empty
                        ' and reads no vertex lines.
                        ReDim irregx(irreg_num)
                        ReDim irregy(irreg_num)
                        ReDim irregz(irreg_num)
                        ReDim irregxu(irreg_num)
                        ReDim irregyu(irreg_num)
                        ReDim irregzu(irreg_num)
                        createirregList.Items.Clear()

                        For i As Integer = 0 To irreg_num - 1
                            createirregList.Items.Add(stream.ReadLine())
                            irregx(i) = Convert.ToDouble(stream.ReadLine(), provider)
                            irregy(i) = Convert.ToDouble(stream.ReadLine(), provider)
                            irregz(i) = Convert.ToDouble(stream.ReadLine(), provider)
                            irregxu(i) = stream.ReadLine()
                            irregyu(i) = stream.ReadLine()
                            irregzu(i) = stream.ReadLine()


                        Next
                    End If


                End If
                blockheatgenInput.Text = Convert.ToDouble(stream.ReadLine(), provider)
                blockheatgenUnit.SelectedIndex = stream.ReadLine()
                createblockflowRateUnit.SelectedIndex = stream.ReadLine()
                createblockflowRate.Text = Convert.ToDouble(stream.ReadLine(), provider)

                createBlockColor.BackColor = Color.FromArgb(stream.ReadLine())
                stream.Close()

            End If
            def_file = use_dir & "\Baffle.def"


            If File.Exists(def_file) Then


                ' Baffle.def takes 28 lines in all: eight skipped, location and plane, six units,
                ' six coordinates, length and width, the flow CheckState, open area with its unit,
                ' and the color.
                Dim stream As System.IO.StreamReader = New System.IO.StreamReader(def_file)

                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                stream.ReadLine()
                ' Baffle.def lists all six units before the six coordinates, unlike the other
                ' files, which put values before units.
                baffleLocation.SelectedIndex = stream.ReadLine()
                bafflePlane.SelectedIndex = stream.ReadLine()
                bafflestartXUnit.SelectedIndex = stream.ReadLine()
                baffleEndXUnit.SelectedIndex = stream.ReadLine()
                bafflestartYUnit.SelectedIndex = stream.ReadLine()
                baffleEndYUnit.SelectedIndex = stream.ReadLine()
                bafflestartZUnit.SelectedIndex = stream.ReadLine()
                baffleEndZUnit.SelectedIndex = stream.ReadLine()
                bafflestartX.Text = Convert.ToDouble(stream.ReadLine(), provider)
                baffleEndX.Text = Convert.ToDouble(stream.ReadLine(), provider)
                bafflestartY.Text = Convert.ToDouble(stream.ReadLine(), provider)
                baffleEndY.Text = Convert.ToDouble(stream.ReadLine(), provider)
                bafflestartZ.Text = Convert.ToDouble(stream.ReadLine(), provider)
                baffleEndZ.Text = Convert.ToDouble(stream.ReadLine(), provider)
                ' baffle_len and baffle_wid go into fields and are parsed with the dot provider,
                ' like the coordinates.
                baffle_len = Convert.ToDouble(stream.ReadLine(), provider)
                baffle_wid = Convert.ToDouble(stream.ReadLine(), provider)
                baffleAllowFlowInput.CheckState = stream.ReadLine()

                baffleOpenAreaInput.Text = Convert.ToDouble(stream.ReadLine(), provider)
                baffleOpenAreaUnit.SelectedIndex = stream.ReadLine()
                createBaffleColor.BackColor = Color.FromArgb(stream.ReadLine())
                stream.Close()

            End If
        Else

            Dim dirc As String = findDir()
            createDir(dirc)

        End If

        ' InitTheCreateValues runs after every .def file has been read and before objRoom is
        ' filled from the room controls.
        InitTheCreateValues()

        ' objRoom is built from the room controls as they are now, so values from Room.def are
        ' used when that file exists and the built-in defaults otherwise.
        objRoom.RoomName = roomName.Text
        ' Text set from a Double uses the current culture, and CDbl parses with the current
        ' culture, so the values round-trip.
        objRoom.RoomLength = CDbl(roomLength.Text)

        objRoom.RoomWidth = CDbl(roomWidth.Text)
        objRoom.RoomHeight = CDbl(roomHeight.Text)
        objRoom.PlenumHeight = CDbl(roomplenThick.Text)
        ' The unit fields keep the selected item's text, not its index. RoomHUnit is later passed
        ' to returnToFeet for the height.
        objRoom.RoomLUnit = CStr(roomlenUnit.SelectedItem)
        objRoom.RoomWUnit = CStr(roomwidUnit.SelectedItem)
        objRoom.RoomHUnit = CStr(roomhghUnit.SelectedItem)
        objRoom.RoomPUnit = CStr(roomptUnit.SelectedItem)
        objRoom.Roomcolor = createroomColor.BackColor

        objRoom.IsroomVisibility = createRoomVisible.Checked
        objRoom.IsroomFill = createRoomFill.Checked
        objRoom.RoomLayout = createGridLayout.SelectedIndex
        ' The tile offsets come from Room.def when it was read, otherwise from whatever
        ' tilexoffset and tilezoffset already held.
        objRoom.Tileoffsetx = tilexoffset
        objRoom.Tileoffsetxunit = tilexoffsetunit
        objRoom.Tileoffsetz = tilezoffset
        objRoom.Tileoffsetzunit = tilezoffsetunit
        ' This mapping runs after the Room.def block, so it decides the final menu checks: 0
        ' checks MenuItem27, 1 checks 31, 2 checks 30, 3 checks 28 and 4 checks 29.
        Select Case objRoom.RoomLayout
            Case 0
                MenuItem27.Checked = True
                MenuItem28.Checked = False
                MenuItem29.Checked = False
                MenuItem30.Checked = False
                MenuItem31.Checked = False
            Case 1
                MenuItem27.Checked = False
                MenuItem28.Checked = False
                MenuItem29.Checked = False
                MenuItem30.Checked = False
                MenuItem31.Checked = True
            Case 2
                MenuItem27.Checked = False
                MenuItem28.Checked = False
                MenuItem29.Checked = False
                MenuItem30.Checked = True
                MenuItem31.Checked = False
            Case 3
                MenuItem27.Checked = False
                MenuItem28.Checked = True
                MenuItem29.Checked = False
                MenuItem30.Checked = False
                MenuItem31.Checked = False
            Case 4
                MenuItem27.Checked = False
                MenuItem28.Checked = False
                MenuItem29.Checked = True
                MenuItem30.Checked = False
                MenuItem31.Checked = False
        End Select
        ' Retplenum is set False here, so the test below leaves plenumstr empty and the room label
        ' gets no plenum text.
        objRoom.RaisedFloor = True
        objRoom.Retplenum = False


        ' The return plenum height is 1.5 in index-0 length units, converted to ldUnit. ldUnit
        ' already holds the Units.def value at this point.
        objRoom.RetPlenumhtinput = returnUsingUnit(1.5, ldUnit)

        objRoom.RetPlenumhtunit = ldUnit
        ' Length and width are converted to feet by unit index. Index 1 divides by 12, and indices
        ' 2 to 4 divide by 0.3048, 30.48 and 304.8, the metre, centimetre and millimetre lengths
        ' of a foot. Example: 6 m gives about 19.685 ft. Index 0 re-reads the text unchanged.
        Select Case roomlenUnit.SelectedIndex
            Case 0
                objRoom.RoomLength = CDbl(roomLength.Text)
            Case 1
                objRoom.RoomLength = objRoom.RoomLength / 12
            Case 2
                objRoom.RoomLength = objRoom.RoomLength / 0.3048
            Case 3
                objRoom.RoomLength = objRoom.RoomLength / 30.48
            Case 4
                objRoom.RoomLength = objRoom.RoomLength / 304.8
        End Select

        ' The width follows the same index rule as the length, and an index outside 0 to 4 leaves
        ' the value as first read.
        Select Case roomwidUnit.SelectedIndex
            Case 0
                objRoom.RoomWidth = CDbl(roomWidth.Text)
            Case 1
                objRoom.RoomWidth = objRoom.RoomWidth / 12
            Case 2
                objRoom.RoomWidth = objRoom.RoomWidth / 0.3048
            Case 3
                objRoom.RoomWidth = objRoom.RoomWidth / 30.48
            Case 4
                objRoom.RoomWidth = objRoom.RoomWidth / 304.8
        End Select

        ' Length and width are snapped after the feet conversion, while the height is snapped
        ' without it and is later converted using its unit label.
        objRoom.RoomLength = snapTheRoom(objRoom.RoomLength, 0)
        objRoom.RoomWidth = snapTheRoom(objRoom.RoomWidth, 1)
        objRoom.RoomHeight = snapTheRoom(objRoom.RoomHeight, 2)
        ' sdy is half the remainder of the room height in feet modulo 2, scaled by
        ' convertGraphLength. Example: 9 ft gives 0.5 times convertGraphLength, 10 ft gives 0, and
        ' 9.5 ft gives 0.75 times convertGraphLength.
        sdy = (returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit) Mod 2) / 2 * convertGraphLength

        Dim plenumstr As String
        If objRoom.Retplenum = True Then
            plenumstr = "(Ceiling Plenum Return)"
        Else
            plenumstr = ""
        End If

        ' The focus leaves a field of the last session's object before the room is drawn and
        ' selected: its Leave then finds nothing selected and commits nothing to a cleared slot.
        editobjTypeInput.Focus()
        ' The room is drawn with the converted length and width. objRoom.Reg is then built from
        ' Pat, so this order must stay.
        CreateobjRoom(objRoom.RoomLength, objRoom.RoomWidth, objRoom.Roomcolor, objRoom.RoomName, plenumstr)


        objRoom.Reg = New Region(Pat)

        ' The new room graphic becomes the selected object on the design surface.
        DesignSurface1.SelectedObject = roomGraphicobject

        ' temp1 to temp4 keep the four room unit labels as they stand after the .def reads.
        temp1 = objRoom.RoomLUnit
        temp2 = objRoom.RoomWUnit
        temp3 = objRoom.RoomHUnit
        temp4 = objRoom.RoomPUnit
        ' The grid uses the snapped room length and width and is drawn in green.
        CreateGrid(objRoom.RoomLength, objRoom.RoomWidth, Color.Green, True)
        ' room_count goes up on each load and is not reset in this method.
        room_count = room_count + 1
        editPanel.Visible = True
        editRoomTabControl.Visible = True
        editCrackTabControl.Visible = False
        editblockTabControl.Visible = False
        ' The edit panel shows the room tab and hides the CRAC and block tabs before
        ' editroomupdate runs.
        editobjTypeInput.SelectedItem = "ROOM"

        editroomupdate()

        Dim dir_str As String, cracDir As String
        Dim libName1() As String
        Dim libName2() As String

        dir_str = findDir()


        ' The vendor CRAC library path is built from findDir, while the user library below uses
        ' getUserWorkingDir.
        cracDir = dir_str & "\CoolSim_Files\CoolSim_Lib\CRAC_Lib\"


        If Directory.Exists(cracDir & "Liebert\") Then
            libName1 = System.IO.Directory.GetFiles(cracDir & "Liebert\")

            System.Array.Sort(libName1)
        End If
        Dim filename As String
        filename = getUserWorkingDir() & "\CoolSim_Files\User_Lib\CRAC_Lib\New-Lib.jou"
        Dim cnt As Integer = 0

        ' libName2 is filled only when the user library folder exists, and the list is sorted so
        ' the rewritten file lists names in order.
        If Directory.Exists(getUserWorkingDir() & "\CoolSim_Files\User_Lib\CRAC_Lib\") Then
            libName2 = System.IO.Directory.GetFiles(getUserWorkingDir() & "\CoolSim_Files\User_Lib\CRAC_Lib\")
            System.Array.Sort(libName2)
        End If


        ' New-Lib.jou is rewritten only if it already exists, which means the User_Lib folder
        ' exists and libName2 was filled above. FileMode.Create truncates the old contents. The
        ' first line holds the file count minus 2. Each following line is a file name with its
        ' folder removed and New-Lib skipped.
        If File.Exists(filename) Then
            Dim fstream As New System.IO.FileStream(filename, IO.FileMode.Create)
            Dim strmwrt As New System.IO.StreamWriter(fstream)

            strmwrt.WriteLine(libName2.Length - 2)

            For i As Integer = 0 To libName2.Length - 1
                ' Everything up to and including the last backslash is removed, leaving the bare
                ' file name.
                libName2(i) = libName2(i).Remove(0, libName2(i).LastIndexOf("\") + 1)
                ' The extension after the last dot is dropped. Example: "Foo.lib" becomes "Foo".
                libName2(i) = System.IO.Path.GetFileNameWithoutExtension(libName2(i))
                If libName2(i) <> "New-Lib" Then
                    strmwrt.WriteLine(libName2(i))
                End If
            Next

            strmwrt.Close()

        End If

        ' The manufacturer list is rebuilt with three entries on every load.
        cracManf.Items.Clear()
        cracManf.Items.Add("DataAire")
        cracManf.Items.Add("Liebert")
        cracManf.Items.Add("User Defined")


        Dim filename1, use_dir1 As String

        use_dir1 = findDir()


        ' Color.jou is looked up under findDir, not under the getUserWorkingDir folder that held
        ' the .def files, and the two may differ.
        filename1 = use_dir1 & "\CoolSim_Files\CoolSim_Def\Color.jou"


        ' Color.jou holds two Boolean lines: black, then white. Without it, black is used.
        If File.Exists(filename1) Then
            Dim strmrd As New System.IO.StreamReader(filename1)
            ' Each line is parsed from the text True or False.
            blackColor.Checked = strmrd.ReadLine()
            whitecolor.Checked = strmrd.ReadLine()
            strmrd.Close()
        Else
            blackColor.Checked = True
            whitecolor.Checked = False
        End If

        ' Clearing firsttime is what stops the registry write, screen scaling and splash from
        ' running again on a later load.
        If firsttime Then
            l.Close()
            firsttime = False

        End If
        Dim k_index As Integer

        ' last_obj is updated only when a room graphic exists, and otherwise keeps its earlier
        ' value.
        If Not (roomGraphicobject Is Nothing) Then
            last_obj = roomGraphicobject
        End If
        editRoomTabControl.SelectedIndex = 0
        ' The supplemental-cooling checkbox on the room tab mirrors supcoolOn.
        If supcoolOn = True Then
            editRoomSupplementalCooling.Checked = True
        Else
            editRoomSupplementalCooling.Checked = False

        End If
        ' The room graphic's width and height are stored as base_l and base_w, together with
        ' old_zoom and new_zoom reset to 1.0.
        base_l = roomGraphicobject.Width
        base_w = roomGraphicobject.Height
        old_zoom = 1.0
        new_zoom = 1.0
        Dim filList() As String
        ' SaveTheScratch sets scratch_dir and makes the folder; the files it writes are cleared here.
        SaveTheScratch()
        ' Every file directly in scratch_dir is deleted. Subfolders are left. undo_level and
        ' undo_count are reset right after.
        filList = System.IO.Directory.GetFiles(scratch_dir)
        For k_index = 0 To filList.Length - 1
            If System.IO.File.Exists(filList(k_index)) Then
                System.IO.File.Delete(filList(k_index))
            End If
        Next
        undo_level = 0
        undo_count = 0
        ' The checkbox is cleared before the click handler runs, so the handler sees the unchecked
        ' state.
        coarseMesh.Checked = False

        coarseMesh_Click(sender, e)

        ' The unit switches run last, so the displayed fields pick up the unit indices read from
        ' Units.def after every default is loaded.
        Call changetheLengthUnit(ldUnit)

        ' The length unit index ldUnit is also applied to width and height, since Units.def holds
        ' a single length unit.
        Call changetheWidthUnit(ldUnit)

        Call changetheHeightUnit(ldUnit)

        ' Temperature, flow, capacity and power each get their own index from Units.def. presUnit
        ' and velUnit have no switch call here.
        Call changetheTempUnit(tmUnit)

        Call changetheFlowUnit(frUnit)

        Call changetheCCapUnit(cpUnit)

        Call changethePowUnit(pwUnit)
        ' The threshold applies to the area in the units RoomLength and RoomWidth hold after the
        ' feet conversion and snapping. Example: 120 x 90 = 10800 brings the design surface to the
        ' front.
        If objRoom.RoomLength * objRoom.RoomWidth > 10000 Then

            DesignSurface1.BringToFront()

            GroupBox24.SendToBack()
        Else
            ' Below the area threshold, the panels, the label and the group box are brought to the
            ' front instead of the design surface.
            Panel14.BringToFront()
            Label207.BringToFront()
            Panel2.BringToFront()
            GroupBox24.BringToFront()
        End If

    End Sub


End Class
