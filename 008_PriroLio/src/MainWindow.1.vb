Imports PriroLio.GraphicObjects

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

#Region "Declaration of variables"
    Dim App_dir As String
    Dim ins_area As String
    Dim licPath As String
    Dim version As Double
    Dim frm26 As Form26
    Dim grid As mesh
    Dim LoadCurve1 As PerformCurve
    Dim loadrack As cableRack
    Dim nrt As System.Timers.Timer
    Dim Reg As Region

    Dim RoomU() As Integer
    Dim RackU() As Integer
    Dim CrackU() As Integer
    Dim CableU() As Integer
    Dim BaffleU() As Integer
    Dim TileU() As Integer
    Dim rctile() As Integer
    Dim rctemp() As Integer
    Dim ptemp() As Integer
    Dim btemp() As Integer
    Dim temp1, temp2, temp3, temp4 As Integer

    Dim FloorFlag As Integer
    Dim RackInitFlag As Integer
    Dim BaffleDragFlag As Integer
    Dim SensorIndex As Integer
    Dim irreg_num As Integer
    Dim objectid As Integer
    Dim createModeflag As Boolean
    Dim editModeflag As Boolean
    Dim rack_flag As Boolean
    Dim tile_flag As Boolean
    Dim mv_flag As Boolean
    Dim mvorcp As Boolean
    Dim win_select As Boolean
    Dim mouse_select As Boolean
    Dim Group_Select_On As Boolean
    Dim m_baffleLock As Boolean
    Dim N_FLAG, S_FLAG, E_FLAG, W_FLAG As Boolean
    Dim SNAP_X, SNAP_Z As Double
    Dim sbobjName As String
    Dim expect_Rise As String
    Dim room_floor_area As Double

    Dim mouse_x, mouse_y As Integer
    Dim scr_x, scr_y As Integer
    Dim old_panx, old_panz As Double
    Dim new_panx, new_panz As Double
    Dim cur_x, cur_z As Double
    Dim down_x, down_z As Double
    Dim del_z As Double
    Dim group_on_x, group_on_z As Double
    Dim SBox_X, SBox_Y As Single
    Dim last_x, last_y As Double
    Dim last_x1, last_y1 As Double
    Dim last_x2, last_y2 As Double
    Dim old_cX, old_cZ As Double
    Dim org_crack_x, org_crack_y As Double
    Dim org_baffle_x, org_baffle_y As Double
    Dim old_rackx, old_rackz As Double
    Dim new_rackx, new_rackz As Double
    Dim old_xdvx, old_xdvz As Double
    Dim new_xdvx, new_xdvz As Double
#End Region

#Region "Structures"
    Public Structure Rack
        Dim name As String
        Dim RackBuilderFlag As Integer
        Dim num As Integer
        Dim xPos As Double
        Dim zPos As Double
        Dim xunit As Integer
        Dim zunit As Integer
        Dim length As Double
        Dim width As Double
        Dim height As Double
        Dim lunit As Integer
        Dim wunit As Integer
        Dim hunit As Integer
        Dim rackAlign As Integer
        Dim flowDir As Integer
        Dim type As Integer
        Dim inds As Boolean
        Dim thermalCond As Integer
        Dim flowRate() As Double
        Dim flowRateUnit() As Integer
        Dim tempRise() As Double
        Dim tempRiseunit() As Integer
        Dim heatload() As Double
        Dim heatloadunit() As Integer
        Dim expectrise() As Double
        Dim expectriseunit() As Integer
        Dim flowunit As Integer
        Dim color As Color
        Dim flag As Boolean
        Dim visibility As Boolean
        Dim rackGraphicobject As GraphicObject
        Dim lineObject() As GraphicObject
        Dim textObject As GraphicObject
        Dim dirObject As GraphicObject
        Dim ductGraphicObject() As GraphicObject
        Dim cableGraphicObject() As GraphicObject
        Dim cable As cableRack
        Dim make As Integer
        Dim model As Integer
        Dim VED As Boolean
        Dim VEDLength As Double
        Dim VEDLengthunit As Integer
        Dim hid As Double
        Dim hidU As Integer
        Dim lid As Double
        Dim lidU As Integer
        Dim wid As Double
        Dim widU As Integer
        Dim outlet_temp() As Double
        Dim min_itemp() As Double
        Dim ave_itemp() As Double
        Dim max_itemp() As Double
        Dim heat_flux() As Double
        Dim x_cnt As Integer
        Dim y_cnt As Integer
        Dim z_cnt As Integer
    End Structure

    Public Structure cableRack
        Dim num As Integer
        Dim perflow() As Double
        Dim cable() As Boolean
        Dim lofcab() As Double
        Dim wofcab() As Double
        Dim lcu As Integer
        Dim wcu As Integer
        Dim indCable As Boolean
        Dim coolscfm() As Double
        Dim ctray() As Boolean
    End Structure

    Public Structure Gril
        Dim name As String
        Dim align As Integer
        Dim num As Integer
        Dim xdist As Double
        Dim zdist As Double
        Dim len As Double
        Dim wid As Double
        Dim xunit As Integer
        Dim zunit As Integer
        Dim lunit As Integer
        Dim wunit As Integer
        Dim color As Color
        Dim flag As Boolean
        Dim flag2 As Boolean
        Dim grilGraphicobject As GraphicObject
        Dim perOpenArea As Double
        Dim perOpenAreaUnit As Integer
        Dim inds As Boolean
        Dim lineobject1() As GraphicObject
        Dim lineobject2() As GraphicObject
        Dim flowdata As Double
        Dim visibility As Boolean
        Dim x_cnt As Integer
        Dim y_cnt As Integer
        Dim z_cnt As Integer
    End Structure

    Public Structure Cable
        Dim name As String
        Dim x As Double
        Dim z As Double
        Dim len As Double
        Dim wid As Double
        Dim open As Double
        Dim xunit As Integer
        Dim zunit As Integer
        Dim lenunit As Integer
        Dim widunit As Integer
        Dim openunit As Integer
        Dim clr As Color
        Dim flag As Boolean
        Dim ctray As Boolean
        Dim coolcfm As Double
        Dim cablegraphicobject As GraphicObject
        Dim visibility As Boolean
        Dim x_cnt As Integer
        Dim y_cnt As Integer
        Dim z_cnt As Integer
    End Structure

    Public Structure SupCool
        Dim name As String
        Dim align As Integer
        Dim num As Integer
        Dim make As Integer
        Dim model As Integer
        Dim status() As Boolean
        Dim XDV As XDVUnit
        Dim XDO As XDOUnit
        Dim Diff As DiffUnit
        Dim pcurve As PerformCurve
        Dim color As Color
        Dim flag As Boolean
        Dim flowdir As Integer
        Dim coolSpec As Integer
        Dim coolCap() As Double
        Dim tempDrop() As Double
        Dim supTemp() As Double
        Dim coolCapUnit() As Integer
        Dim tempDropUnit() As Integer
        Dim supTempUnit() As Integer
        Dim inds As Boolean
        Dim SupCoolGraphicobject As GraphicObject
        Dim lineobject() As GraphicObject
        Dim flowRate() As Double
        Dim flowRateUnit() As Integer
        Dim visibility As Boolean
        Dim arrowobject As GraphicObject
        Dim lnobject As GraphicObject
        Dim thermoStat As Double
        Dim thermoStatUnit As Integer
        Dim statObject() As GraphicObject
        Dim cross_statobject() As GraphicObject
        Dim cross_coilobject() As GraphicObject
        Dim coilObject() As GraphicObject
        Dim fan1object() As GraphicObject
        Dim fan2object() As GraphicObject
        Dim fan3object() As GraphicObject
        Dim fan() As Integer
        Dim freq() As Integer
        Dim coilstatus() As Boolean
        Dim fanstatus() As Boolean
        Dim x_cnt As Integer
        Dim y_cnt As Integer
        Dim z_cnt As Integer
    End Structure

    Public Structure DiffUnit
        Dim sx As Double
        Dim sy As Double
        Dim sz As Double
        Dim len As Double
        Dim wid As Double
        Dim hgh As Double
        Dim sxunit As Integer
        Dim syunit As Integer
        Dim szunit As Integer
        Dim lenunit As Integer
        Dim widunit As Integer
        Dim hghunit As Integer
        Dim rtTemp() As Double
        Dim spTemp() As Double
        Dim mass_rate() As Double
        Dim flux() As Double
    End Structure

    Public Structure PerformCurve
        Public Enum methodList
            useCapa = 0
            useWater = 1
            useRefri = 2
        End Enum
        Dim num As Integer
        Dim flowRate As Double
        Dim flowRateUnit As Integer
        Dim method As Integer
        Dim data1() As Double
        Dim data2() As Double
        Dim data3() As Double
        Dim data4() As Double
        Dim data5() As Double
        Dim atu() As Integer
        Dim stu() As Integer
        Dim hru() As Integer
        Dim tdu() As Integer
        Dim tstat As Double
        Dim tstatu As Integer
        Dim retu As Integer
        Dim tempu As Integer
        Dim dropu As Integer
        Dim heatu As Integer
        Dim libcool As Boolean
        Dim libtempdrop As Boolean
        Dim libsuptemp As Boolean
    End Structure

    Public Structure Polygonal
        Dim type As Integer
        Dim reg As regular
        Dim irreg As irregular
        Dim pts() As PointF
    End Structure

    Public Structure regular
        Dim num As Integer
        Dim startX As Double
        Dim StartY As Double
        Dim startz As Double
        Dim length As Double
        Dim height As Double
        Dim sXUnit As Integer
        Dim sYUnit As Integer
        Dim sZUnit As Integer
        Dim lUnit As Integer
        Dim hUnit As Integer
    End Structure

    Public Structure irregular
        Dim num As Integer
        Dim vert() As pnts
        Dim height As Double
        Dim hunit As Integer
    End Structure

    Public Structure InOutSpec
        Dim inlet_num As Integer
        Dim inlet_len As Double
        Dim inlet_wid As Double
        Dim inlet_lenu As Integer
        Dim inlet_widu As Integer
        Dim inlet_offx() As Double
        Dim inlet_offxu() As Integer
        Dim inlet_offz() As Double
        Dim inlet_offzu() As Integer
        Dim outlet_num As Integer
        Dim outlet_len As Double
        Dim outlet_wid As Double
        Dim outlet_lenu As Integer
        Dim outlet_widu As Integer
        Dim outlet_offx() As Double
        Dim outlet_offxu() As Integer
        Dim outlet_offz() As Double
        Dim outlet_offzu() As Integer
    End Structure

    ''' <summary>
    ''' The display mode record of user32's EnumDisplaySettings and ChangeDisplaySettings.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, CharSet:=System.Runtime.InteropServices.CharSet.Auto)>
    Public Structure DEVMODE
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=32)> Public dmDeviceName As String
        Public dmSpecVersion As Short
        Public dmDriverVersion As Short
        Public dmSize As Short
        Public dmDriverExtra As Short
        Public dmFields As Integer
        Public dmPositionX As Integer
        Public dmPositionY As Integer
        Public dmDisplayOrientation As Integer
        Public dmDisplayFixedOutput As Integer
        Public dmColor As Short
        Public dmDuplex As Short
        Public dmYResolution As Short
        Public dmTTOption As Short
        Public dmCollate As Short
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=32)> Public dmFormName As String
        Public dmLogPixels As Short
        Public dmBitsPerPel As Integer
        Public dmPelsWidth As Integer
        Public dmPelsHeight As Integer
        Public dmDisplayFlags As Integer
        Public dmDisplayFrequency As Integer
        Public dmICMMethod As Integer
        Public dmICMIntent As Integer
        Public dmMediaType As Integer
        Public dmDitherType As Integer
        Public dmReserved1 As Integer
        Public dmReserved2 As Integer
        Public dmPanningWidth As Integer
        Public dmPanningHeight As Integer
    End Structure

    ''' <summary>
    ''' Sends one message to the viewer listening on a local TCP port.
    ''' </summary>
    Public Class SocketsClient
        Private m_client As System.Net.Sockets.TcpClient

        Public Sub Connect(ByVal host As String, ByVal port As Integer)
            m_client = New System.Net.Sockets.TcpClient(host, port)
        End Sub

        Public Sub SendData(ByVal data() As Byte)
            m_client.GetStream().Write(data, 0, data.Length)
        End Sub

        Public Sub Disconnect()
            If Not m_client Is Nothing Then
                m_client.Close()
                m_client = Nothing
            End If
        End Sub
    End Class
#End Region

#Region "Enumeration"
    Public Enum [CType]
        cub = 0
        cyl = 1
        poly = 2
    End Enum

    Public Enum BLOCKctype
        rectangle = 0
        cylinder = 1
        polygon = 2
    End Enum

    Public Enum ptype
        reg = 0
        irreg = 1
    End Enum

    Public Enum polyType
        reg = 0
        irreg = 1
    End Enum

    Public Enum BLOCKptype
        regularpoly = 0
        irregularpoly = 1
    End Enum

    Public Enum location
        floor = 0
        plenum = 1
        both = 2
    End Enum

    Public Enum BLOCKLOC
        PLENUM = 1
    End Enum

    Public Enum PLANEd
        xy = 0
        yz = 1
    End Enum

    Public Enum Direction
        vX = 0
        vY = 1
        vZ = 2
    End Enum

    Public Enum Length
        ft = 0
    End Enum

    Public Enum RackAlignment
        Vertical = 0
    End Enum

    Public Enum SupCoolList
        XDV = 0
        XDO = 1
    End Enum

    Public Enum enmFlowType
        Flow = 1
        Outflow = 2
    End Enum

    Public Enum enmOrifice
        IsLocatedInPrimaryGraphic = 0
    End Enum

    Public Class Conversions
        Public Enum DataTypeBlock
            RectBlock = 0
            CylBlock = 1
            PolygonBlock = 2
        End Enum
    End Class
#End Region

End Class
