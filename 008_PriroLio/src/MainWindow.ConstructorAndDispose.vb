' Sets up the main form's starting state and tears it down again. The constructor first gives
' every working field its starting value: zoom at 1.0, pan and offsets at zero, counters and ids
' at zero, selection collections empty and the fixed object arrays allocated. It then builds the
' controls through InitializeComponent, with m_NoUpdates set to True for the whole of that call.
' Dispose releases the component container before handing off to the base form.
Option Explicit On
Option Strict On
Imports Welvoro.Comm.Graphics.Setup
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.IO
Imports System.ComponentModel
Imports System.Threading
Imports Welvoro.RSFLib
Imports System.Math
Imports System.Drawing.Printing
Imports System.Threading.Thread
Imports Welvoro.Comm.Graphics
Imports System.Timers
Imports System.Net.Sockets
Imports Microsoft.Win32
Imports Welvoro.Comm.Gui
Imports Welvoro.Comm


Partial Public Class MainWindow

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets any method with a Handles clause on one of these fields receive that
    ''' control's events as soon as an instance is assigned to the field.
    ''' </summary>
    Friend WithEvents Label222 As System.Windows.Forms.Label
    Friend WithEvents Label238 As System.Windows.Forms.Label
    Friend WithEvents Label239 As System.Windows.Forms.Label
    Friend WithEvents Label243 As System.Windows.Forms.Label
    Friend WithEvents Label244 As System.Windows.Forms.Label
    Friend WithEvents Label245 As System.Windows.Forms.Label
    Friend WithEvents Label246 As System.Windows.Forms.Label
    Friend WithEvents Label247 As System.Windows.Forms.Label
    Friend WithEvents Label248 As System.Windows.Forms.Label
    Friend WithEvents Label249 As System.Windows.Forms.Label
    Friend WithEvents TabPage3D As System.Windows.Forms.TabPage


#Region " Windows Form Designer generated code "
    Public Sub New()
        MyBase.New()

        ' Every field below is assigned before InitializeComponent runs, so any code that runs
        ' during that call finds these collections and arrays already created rather than Nothing.
        m_objTileLeakage = New TileLekageVO()
        ' A System.Timers.Timer starts disabled, so this 3000 ms timer raises Elapsed only once
        ' Start is called or Enabled is set to True.
        nrt = New System.Timers.Timer(3000.0)
        wsClient = New MainWindow.SocketsClient()
        m_baffleLock = False
        Group_Select_On = False
        mfrs = New TileLayoutForm()
        rfrs = New CableCutoutSpeciForm()
        ' ins_area holds the executable's folder, while test further down holds the process's
        ' current directory. The two differ when the program is launched from another working
        ' directory.
        ins_area = System.Windows.Forms.Application.StartupPath
        frm26 = New AssessmentReportForm()
        DO_TILE_SNAP = True
        ' Tile snapping starts switched on with a tile size of 2.0, and all offsets and snap
        ' origins start at zero.
        TILE_SIZE = 2.0
        OFF_X = 0.0
        OFF_Z = 0.0
        SNAP_X = 0.0
        SNAP_Z = 0.0
        tilexoffset = 0.0
        tilezoffset = 0.0
        tilexoffsetunit = 0
        tilezoffsetunit = 0
        N_FLAG = False
        S_FLAG = False
        E_FLAG = False
        W_FLAG = False
        view_mode = False
        fopenBool = False
        airId = -1
        zoomRect = Nothing
        selectedObject = New PriroLio.GraphicObjects.GraphicObjectCollection()
        selectRect = Nothing
        oldCopy = Nothing
        out_room = True
        mselectedobject = New PriroLio.GraphicObjects.GraphicObjectCollection()
        mselectrect = Nothing
        mselectobject2 = New PriroLio.GraphicObjects.GraphicObjectCollection()
        mselectobject3 = New PriroLio.GraphicObjects.GraphicObjectCollection()
        nft = -1
        cselectedobject = New PriroLio.GraphicObjects.GraphicObjectCollection()
        cselectrect = Nothing
        cselectobject2 = New PriroLio.GraphicObjects.GraphicObjectCollection()
        cselectobject3 = New PriroLio.GraphicObjects.GraphicObjectCollection()
        selectobject2 = New PriroLio.GraphicObjects.GraphicObjectCollection()
        selectobject3 = New PriroLio.GraphicObjects.GraphicObjectCollection()
        ' Old and new zoom both start at 1.0 and the pan pairs further down at zero, so the first
        ' comparison between old and new view state shows no change.
        old_zoom = 1.0
        new_zoom = 1.0
        windowZoom = False
        mouse_select = False
        win_select = False
        SBox = Nothing
        mv_flag = False
        showcolumn = True
        showRow = True
        ' Undo starts with no levels recorded, and sfname starts as an empty stack.
        undo_level = 0
        undo_count = 0
        sfname = New System.Collections.Stack()
        tsk = New System.Windows.Forms.ToolTip()
        right_click = False
        supcoolOn = False
        nfrm = New CoolSimNavForm()
        old_panx = 0.0
        old_panz = 0.0
        new_panx = 0.0
        new_panz = 0.0
        version = 1.006
        ' licPath is built by plain concatenation onto AppDirModule.AppDir, so its exact form
        ' depends on whether AppDir ends in a separator.
        licPath = AppDirModule.AppDir & "\Fluent.Inc\license\ntx86\liblic83_md.dll"
        cur_x = 0.0
        cur_z = 0.0
        firsttime = True
        test = System.IO.Directory.GetCurrentDirectory()
        plot_mode = False
        xdv_plot = False
        xdo_plot = False
        dis_mode1 = 0
        dis_mode2 = 0
        cp = 1006.43
        loc = 1
        pan = False
        run1 = False
        run2 = False
        fail_intersection = False
        Delta_x = 0.0
        Delta_y = 0.0
        Delta_z = 0.0
        baffle_len = 3.0
        baffle_wid = 0.0
        create_intersect = False
        copy_intersect = False
        move_intersect = False
        sdx = 0.0
        sdy = 0.0
        sdz = 0.0
        dummytile1 = Nothing
        dummytile2 = Nothing
        dummyrack1 = Nothing
        dummyrack2 = Nothing
        dummysupcool1 = Nothing
        dummysupcool2 = Nothing
        arlDataGraphicObject = New System.Collections.ArrayList()
        rack_flag = True
        tile_flag = True
        justflag = False
        editmcp = False
        selected = False
        Pat = New System.Drawing.Drawing2D.GraphicsPath()
        room_count = 0
        crack_count = 0
        rack_count = 0
        tile_count = 0
        gril_count = 0
        block_count = 0
        baffle_count = 0
        cable_count = 0
        SupCool_count = 0
        testing = False
        arlGridObject1 = New System.Collections.ArrayList()
        arlColObject = New System.Collections.ArrayList()
        arlRowObject = New System.Collections.ArrayList()
        arlColObject1 = New System.Collections.ArrayList()
        arlRowObject1 = New System.Collections.ArrayList()
        arlGridObject2 = New System.Collections.ArrayList()
        arlRackArrow = New System.Collections.ArrayList()
        arlRackText = New System.Collections.ArrayList()
        gridObjectCount = 0
        rowObjectCount = 0
        colObjectCount = 0
        rowObjectCount1 = 0
        colObjectCount1 = 0
        gridObjectCount1 = 0
        ' In VB an array bound is the upper index, not the length. New Integer(16) {} gives 17
        ' elements indexed 0 to 16, and TileU's New Integer(2) {} gives 3.
        btemp = New Integer(16) {}
        ptemp = New Integer(4) {}
        bftemp = New Integer(7) {}
        rctemp = New Integer(5) {}
        rctile = New Integer(3) {}
        CableU = New Integer(5) {}
        RoomU = New Integer(4) {}
        CrackU = New Integer(8) {}
        TileU = New Integer(2) {}
        RackU = New Integer(5) {}
        BaffleU = New Integer(6) {}
        BlockU = New Integer(20) {}
        ' The per-type ids, like the per-type counts above, all start at zero for an empty layout.
        Crac_id = 0
        Block_id = 0
        Baffle_id = 0
        Rack_id = 0
        Tile_id = 0
        Cable_id = 0
        Gril_id = 0
        SupCool_id = 0
        flag = True
        objRoom = New RoomVO()
        arlBaffleObject = New System.Collections.ArrayList()
        ' Each object table is allocated once with upper bound 5000, giving 5001 slots indexed 0
        ' to 5000; SupCoolobject gets 1001 slots. These are fixed arrays, so an index past the
        ' bound raises IndexOutOfRangeException rather than growing the array.
        blockObject = New MainWindow.block(5000) {}
        crackObject = New MainWindow.crack(5000) {}
        rackObject = New MainWindow.Rack(5000) {}
        tileobject = New MainWindow.Tile(5000) {}
        cableObject = New MainWindow.Cable(5000) {}
        grilobject = New MainWindow.Gril(5000) {}
        SupCoolobject = New MainWindow.SupCool(1000) {}
        density = New DensityVO()
        FileOpenFlag = 0
        FloorFlag = 0
        RackInitFlag = 0
        ' Defaultfrm and DefaultfrmForPara are bare Form instances that are only created here, not
        ' shown.
        Defaultfrm = New System.Windows.Forms.Form()
        DefaultfrmForPara = New System.Windows.Forms.Form()
        ParaSimCount = 0
        rtbOutPut = New System.Windows.Forms.RichTextBox()
        BaffleDragFlag = 0
        ResolutionFlag = 0
        ' m_NoUpdates stays True for the whole InitializeComponent call and is cleared only after
        ' it returns, so anything that reads the flag during control setup sees True. Reordering
        ' these three steps would change what such code observes.
        m_NoUpdates = True

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        m_NoUpdates = False
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True when called through Dispose() and False from the finalizer. Managed
        ' components are released only in the first case, while MyBase.Dispose runs in both.
        If disposing Then
            ' components stays Nothing when no component was ever added to the container, so it is
            ' checked before Dispose is called on it.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Like the labels above, these WithEvents fields route events to any Handles-bound handler for
    ''' whichever instance is currently assigned.
    ''' </summary>
    Friend WithEvents designSurfacePrintDocument As System.Drawing.Printing.PrintDocument
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents modePanel As System.Windows.Forms.Panel

    Friend WithEvents roomName As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
#End Region
End Class
