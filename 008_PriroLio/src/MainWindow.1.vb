Imports PriroLio.GraphicObjects
Imports System.IO

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

#Region "Declaration of variables"
    Friend WithEvents TabControlView As System.Windows.Forms.TabControl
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
    Dim temp1, temp2, temp3, temp4 As String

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

#Region "Save as default"
    ' Writes the edited object's values into its .def file under CoolSim_Files\CoolSim_Def, line
    ' for line in the order Form1_Load reads them back into the create panel. A line that the
    ' object does not hold keeps the current default.
    Private Sub editSaveasDefBttn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles editSaveasDefBttn.Click
        Dim use_dir As String = getUserWorkingDir() & "\CoolSim_Files\CoolSim_Def"
        Dim p As New System.Globalization.NumberFormatInfo
        p.NumberDecimalSeparator = "."
        Dim sw As StreamWriter = Nothing
        Dim i As Integer
        Try
            Directory.CreateDirectory(use_dir)
            Select Case CStr(editobjTypeInput.SelectedItem)
                Case "ROOM"
                    sw = defWriter(use_dir & "\Room.def", "Room", 8)
                    sw.WriteLine(editroomName.Text)
                    sw.WriteLine(CDbl(editroomlen.Text).ToString(p))
                    sw.WriteLine(CDbl(editroomWid.Text).ToString(p))
                    sw.WriteLine(CDbl(editroomHgh.Text).ToString(p))
                    sw.WriteLine(CDbl(editroompt.Text).ToString(p))
                    sw.WriteLine(editroomlenUnit.SelectedIndex)
                    sw.WriteLine(editroomWidUnit.SelectedIndex)
                    sw.WriteLine(editroomHghUnit.SelectedIndex)
                    sw.WriteLine(editroomptUnit.SelectedIndex)
                    sw.WriteLine(objRoom.Roomcolor.ToArgb())
                    sw.WriteLine(objRoom.RoomLayout)
                    sw.WriteLine(objRoom.Tileoffsetx.ToString(p))
                    sw.WriteLine(objRoom.Tileoffsetxunit)
                    sw.WriteLine(objRoom.Tileoffsetz.ToString(p))
                    sw.WriteLine(objRoom.Tileoffsetzunit)
                    sw.WriteLine(DO_TILE_SNAP)
                Case "Supplemental Cooling"
                    Dim s As SupCool = SupCoolobject(SupCool_id)
                    sw = defWriter(use_dir & "\SupCool.Def", "Supplemental Cooling", 8)
                    sw.WriteLine(s.align)
                    sw.WriteLine(s.num)
                    sw.WriteLine(s.thermoStat.ToString(p))
                    sw.WriteLine(s.thermoStatUnit)
                    sw.WriteLine(s.flowdir)
                    sw.WriteLine(s.coolSpec)
                    sw.WriteLine(s.status(0))
                    sw.WriteLine(s.flowRate(0).ToString(p))
                    sw.WriteLine(s.flowRateUnit(0))
                    sw.WriteLine(s.tempDrop(0).ToString(p))
                    sw.WriteLine(s.tempDropUnit(0))
                    sw.WriteLine(s.supTemp(0).ToString(p))
                    sw.WriteLine(s.supTempUnit(0))
                    sw.WriteLine(s.coolCap(0))
                    sw.WriteLine(s.coolCapUnit(0))
                    sw.WriteLine(s.pcurve.num)
                    sw.WriteLine(s.pcurve.method)
                    sw.WriteLine(s.pcurve.flowRate.ToString(p))
                    sw.WriteLine(s.pcurve.flowRateUnit)
                    defWriteCurveTail(sw, s.pcurve, p)
                    sw.WriteLine(s.make)
                    sw.WriteLine(s.model)
                    sw.WriteLine(s.XDV.loc)
                    sw.WriteLine(s.XDV.stacked)
                    sw.WriteLine(s.XDV.sy.ToString(p))
                    sw.WriteLine(s.XDV.sxunit)
                    sw.WriteLine(s.XDV.syunit)
                    sw.WriteLine(s.XDV.szunit)
                    sw.WriteLine(s.XDO.sy.ToString(p))
                    sw.WriteLine(s.XDO.sxunit)
                    sw.WriteLine(s.XDO.syunit)
                    sw.WriteLine(s.XDO.szunit)
                    sw.WriteLine(s.Diff.sy.ToString(p))
                    sw.WriteLine(s.Diff.sxunit)
                    sw.WriteLine(s.Diff.syunit)
                    sw.WriteLine(s.Diff.szunit)
                    sw.WriteLine(s.Diff.len.ToString(p))
                    sw.WriteLine(s.Diff.wid.ToString(p))
                    sw.WriteLine(s.Diff.hgh.ToString(p))
                    sw.WriteLine(s.Diff.lenunit)
                    sw.WriteLine(s.Diff.widunit)
                    sw.WriteLine(s.Diff.hghunit)
                    sw.WriteLine(s.color.ToArgb())
                    sw.WriteLine(s.inds)
                    sw.WriteLine(s.flowdir)
                    sw.WriteLine(s.fan(0))
                    sw.WriteLine(s.freq(0))
                    sw.WriteLine(s.freq(0))
                Case "CRAC"
                    Dim c As crack = crackObject(Crac_id)
                    sw = defWriter(use_dir & "\CRAC.def", "CRAC", 9)
                    sw.WriteLine(c.cracLibType)
                    sw.WriteLine(c.cracLib)
                    sw.WriteLine(c.heattype.met)
                    sw.WriteLine(c.loc)
                    sw.WriteLine(c.XPos.ToString(p))
                    sw.WriteLine(c.YPos.ToString(p))
                    sw.WriteLine(c.Len.ToString(p))
                    sw.WriteLine(c.Wid.ToString(p))
                    sw.WriteLine(c.Hgh.ToString(p))
                    sw.WriteLine(c.Xunit)
                    sw.WriteLine(c.Yunit)
                    sw.WriteLine(c.lenUnit)
                    sw.WriteLine(c.widUnit)
                    sw.WriteLine(c.hghUnit)
                    sw.WriteLine(c.CrackStatus)
                    sw.WriteLine(CInt(IIf(c.turningVane, CheckState.Checked, CheckState.Unchecked)))
                    sw.WriteLine(c.FlowType)
                    sw.WriteLine(c.Frontflowdir)
                    If c.turningVane Then
                        sw.WriteLine(curvedDirInput.Items.Count)
                        For i = 0 To curvedDirInput.Items.Count - 1
                            sw.WriteLine(curvedDirInput.Items(i))
                        Next
                        sw.WriteLine(c.FlowDirection)
                    End If
                    sw.WriteLine(c.airFlow.ToString(p))
                    sw.WriteLine(c.airFlowUnit)
                    sw.WriteLine(c.ccSpec)
                    sw.WriteLine(c.heatRejec.ToString(p))
                    sw.WriteLine(c.heatRejecUnit)
                    sw.WriteLine(c.tempDrop.ToString(p))
                    sw.WriteLine(c.tempDropUnit)
                    sw.WriteLine(c.supTemp.ToString(p))
                    sw.WriteLine(c.supTempUnit)
                    sw.WriteLine(c.pCurve.num)
                    sw.WriteLine(c.pCurve.flowRate.ToString(p))
                    sw.WriteLine(c.pCurve.flowRateUnit)
                    sw.WriteLine(c.pCurve.method)
                    defWriteCurveTail(sw, c.pCurve, p)
                    sw.WriteLine(c.inl.num)
                    sw.WriteLine(c.inl.len.ToString(p))
                    sw.WriteLine(c.inl.wid.ToString(p))
                    sw.WriteLine(c.inl.lunit)
                    sw.WriteLine(c.inl.wunit)
                    For i = 0 To c.inl.num - 1
                        sw.WriteLine(c.inl.offx(i).ToString(p))
                        sw.WriteLine(c.inl.offxu(i))
                        sw.WriteLine(c.inl.offz(i).ToString(p))
                        sw.WriteLine(c.inl.offzu(i))
                    Next
                    sw.WriteLine(c.out.num)
                    sw.WriteLine(c.out.len.ToString(p))
                    sw.WriteLine(c.out.wid.ToString(p))
                    sw.WriteLine(c.out.lunit)
                    sw.WriteLine(c.out.wunit)
                    For i = 0 To c.out.num - 1
                        sw.WriteLine(c.out.offx(i).ToString(p))
                        sw.WriteLine(c.out.offxu(i))
                        sw.WriteLine(c.out.offz(i).ToString(p))
                        sw.WriteLine(c.out.offzu(i))
                    Next
                    sw.WriteLine(c.color.ToArgb())
                    sw.WriteLine(c.libcool)
                    sw.WriteLine(c.libtempdrop)
                    sw.WriteLine(c.libperform)
                    sw.WriteLine(c.libsuptemp)
                    sw.WriteLine(CracSpeciModule.libcool)
                    sw.WriteLine(CracSpeciModule.libtempdrop)
                    sw.WriteLine(CracSpeciModule.libsuptemp)
                Case "CABLE CUTOUT"
                    Dim c As Cable = cableObject(Cable_id)
                    sw = defWriter(use_dir & "\Cable.def", "Cable Cutout", 9)
                    sw.WriteLine(c.len.ToString(p))
                    sw.WriteLine(c.wid.ToString(p))
                    sw.WriteLine(c.x.ToString(p))
                    sw.WriteLine(c.z.ToString(p))
                    sw.WriteLine(c.lenunit)
                    sw.WriteLine(c.widunit)
                    sw.WriteLine(c.xunit)
                    sw.WriteLine(c.zunit)
                    sw.WriteLine(c.openunit)
                    sw.WriteLine(c.open.ToString(p))
                    sw.WriteLine(c.clr.ToArgb())
                Case "GRILL"
                    Dim g As Gril = grilobject(Gril_id)
                    sw = defWriter(use_dir & "\Grill.def", "Grill", 12)
                    sw.WriteLine(g.len.ToString(p))
                    sw.WriteLine(g.wid.ToString(p))
                    sw.WriteLine(g.lunit)
                    sw.WriteLine(g.wunit)
                    sw.WriteLine(g.perOpenArea.ToString(p))
                    sw.WriteLine(g.color.ToArgb())
                Case "ROW OF RACK"
                    Dim r As Rack = rackObject(Rack_id)
                    sw = defWriter(use_dir & "\Rack.def", "Row of Racks", 8)
                    sw.WriteLine(r.rackAlign)
                    sw.WriteLine(r.num)
                    sw.WriteLine(createCableUnderRack.Checked)
                    sw.WriteLine(CDbl(createPerofRackFlow.Text).ToString(p))
                    sw.WriteLine(createPerofRackFlowunit.SelectedIndex)
                    sw.WriteLine(r.flowRate(0).ToString(p))
                    sw.WriteLine(r.flowRateUnit(0))
                    sw.WriteLine(r.length.ToString(p))
                    sw.WriteLine(r.width.ToString(p))
                    sw.WriteLine(r.height.ToString(p))
                    sw.WriteLine(r.xPos.ToString(p))
                    sw.WriteLine(r.zPos.ToString(p))
                    sw.WriteLine(r.lunit)
                    sw.WriteLine(r.wunit)
                    sw.WriteLine(r.hunit)
                    sw.WriteLine(r.xunit)
                    sw.WriteLine(r.zunit)
                    sw.WriteLine(r.flowDir)
                    sw.WriteLine(CInt(IIf(r.inds, CheckState.Checked, CheckState.Unchecked)))
                    sw.WriteLine(r.type)
                    sw.WriteLine(r.thermalCond)
                    sw.WriteLine(r.heatload(0).ToString(p))
                    sw.WriteLine(r.heatloadunit(0))
                    sw.WriteLine(r.expectrise(0).ToString(p))
                    sw.WriteLine(r.expectriseunit(0))
                    sw.WriteLine(r.tempRise(0).ToString(p))
                    sw.WriteLine(r.tempRiseunit(0))
                    sw.WriteLine(r.color.ToArgb())
                    sw.WriteLine(r.make)
                    sw.WriteLine(r.model)
                    sw.WriteLine(r.VED)
                    sw.WriteLine(r.VEDLength)
                    sw.WriteLine(r.VEDLengthunit)
                    sw.WriteLine(r.lid)
                    sw.WriteLine(r.lidU)
                    sw.WriteLine(r.wid)
                    sw.WriteLine(r.widU)
                    sw.WriteLine(r.hid)
                    sw.WriteLine(r.hidU)
                    sw.WriteLine(r.cable.num)
                    sw.WriteLine(r.cable.indCable)
                    sw.WriteLine(r.cable.lcu)
                    sw.WriteLine(r.cable.wcu)
                    For i = 0 To r.cable.num - 1
                        sw.WriteLine(r.cable.cable(i))
                        sw.WriteLine(r.cable.perflow(i).ToString(p))
                        sw.WriteLine(r.cable.lofcab(i).ToString(p))
                        sw.WriteLine(r.cable.wofcab(i).ToString(p))
                    Next
                Case "VENT TILES"
                    Dim t As Tile = tileobject(Tile_id)
                    sw = defWriter(use_dir & "\Tile.def", "Vent Tiles", 8)
                    sw.WriteLine(t.align)
                    sw.WriteLine(t.num)
                    sw.WriteLine(t.xdist.ToString(p))
                    sw.WriteLine(t.zdist.ToString(p))
                    sw.WriteLine(t.xunit)
                    sw.WriteLine(t.zunit)
                    sw.WriteLine(CInt(IIf(t.inds, CheckState.Checked, CheckState.Unchecked)))
                    sw.WriteLine(t.perOpenArea(0))
                    sw.WriteLine(t.perOpenAreaUnit(0))
                    sw.WriteLine(t.color.ToArgb())
                Case "BLOCK"
                    Dim b As block = blockObject(Block_id)
                    sw = defWriter(use_dir & "\Block.def", "Block", 8)
                    sw.WriteLine(b.loc)
                    sw.WriteLine(b.type)
                    sw.WriteLine(b.new_loc)
                    If b.type = 0 Then
                        sw.WriteLine(b.cub.length.ToString(p))
                        sw.WriteLine(b.cub.width.ToString(p))
                        sw.WriteLine(b.cub.height.ToString(p))
                        sw.WriteLine(b.cub.Xdist.ToString(p))
                        sw.WriteLine(b.cub.Ydist.ToString(p))
                        sw.WriteLine(b.cub.Zdist.ToString(p))
                        sw.WriteLine(b.cub.lUnit)
                        sw.WriteLine(b.cub.wUnit)
                        sw.WriteLine(b.cub.hUnit)
                        sw.WriteLine(b.cub.xUnit)
                        sw.WriteLine(b.cub.yunit)
                        sw.WriteLine(b.cub.zUnit)
                    ElseIf b.type = 1 Then
                        sw.WriteLine(b.cyl.vert)
                        If Not b.cyl.vert Then sw.WriteLine(b.cyl.plane)
                        If b.cyl.vert Or b.cyl.plane = 0 Or b.cyl.plane = 1 Then
                            ' Vertical cylinders and both horizontal planes share the same ten lines.
                            If b.cyl.vert Then sw.WriteLine(b.cyl.height.ToString(p))
                            sw.WriteLine(b.cyl.Xcent.ToString(p))
                            sw.WriteLine(b.cyl.Ycent.ToString(p))
                            sw.WriteLine(b.cyl.zcent.ToString(p))
                            sw.WriteLine(b.cyl.Rad.ToString(p))
                            If Not b.cyl.vert Then sw.WriteLine(b.cyl.height.ToString(p))
                            If b.cyl.vert Then sw.WriteLine(b.cyl.hUnit)
                            sw.WriteLine(b.cyl.xUnit)
                            sw.WriteLine(b.cyl.yUnit)
                            sw.WriteLine(b.cyl.zunit)
                            sw.WriteLine(b.cyl.rUnit)
                            If Not b.cyl.vert Then sw.WriteLine(b.cyl.hUnit)
                        End If
                    ElseIf b.type = 2 Then
                        sw.WriteLine(b.poly.type)
                        If b.poly.type = 0 Then
                            sw.WriteLine(True)
                            sw.WriteLine(b.poly.reg.num)
                            sw.WriteLine(b.poly.reg.height.ToString(p))
                            sw.WriteLine(b.poly.reg.length.ToString(p))
                            sw.WriteLine(b.poly.reg.startX.ToString(p))
                            sw.WriteLine(b.poly.reg.StartY.ToString(p))
                            sw.WriteLine(b.poly.reg.startz.ToString(p))
                            sw.WriteLine(b.poly.reg.sXUnit)
                            sw.WriteLine(b.poly.reg.sYUnit)
                            sw.WriteLine(b.poly.reg.sZUnit)
                            sw.WriteLine(b.poly.reg.hUnit)
                            sw.WriteLine(b.poly.reg.lUnit)
                        ElseIf b.poly.type = 1 Then
                            sw.WriteLine(True)
                            sw.WriteLine(b.poly.irreg.height.ToString(p))
                            sw.WriteLine(b.poly.irreg.hunit)
                            sw.WriteLine(b.poly.irreg.num)
                            For i = 0 To b.poly.irreg.num - 1
                                sw.WriteLine("Vertex" & (i + 1))
                                sw.WriteLine(b.poly.irreg.vert(i).x.ToString(p))
                                sw.WriteLine(b.poly.irreg.vert(i).y.ToString(p))
                                sw.WriteLine(b.poly.irreg.vert(i).z.ToString(p))
                                sw.WriteLine(b.poly.irreg.vert(i).xunit)
                                sw.WriteLine(b.poly.irreg.vert(i).yunit)
                                sw.WriteLine(b.poly.irreg.vert(i).zunit)
                            Next
                        End If
                    End If
                    sw.WriteLine(b.heat.ToString(p))
                    sw.WriteLine(b.heatUnit)
                    sw.WriteLine(b.flowUnit)
                    sw.WriteLine(b.flow.ToString(p))
                    sw.WriteLine(b.color.ToArgb())
                Case "BAFFLE"
                    Dim b As BaffleVO = arlBaffleObject(Baffle_id)
                    sw = defWriter(use_dir & "\Baffle.def", "Baffle", 8)
                    sw.WriteLine(b.loc)
                    sw.WriteLine(b.plane)
                    sw.WriteLine(b.SxUnit)
                    sw.WriteLine(b.ExUnit)
                    sw.WriteLine(b.SyUnit)
                    sw.WriteLine(b.EyUnit)
                    sw.WriteLine(b.SzUnit)
                    sw.WriteLine(b.EzUnit)
                    sw.WriteLine(CDbl(b.Sx).ToString(p))
                    sw.WriteLine(CDbl(b.Ex).ToString(p))
                    sw.WriteLine(CDbl(b.Sy).ToString(p))
                    sw.WriteLine(CDbl(b.Ey).ToString(p))
                    sw.WriteLine(CDbl(b.Sz).ToString(p))
                    sw.WriteLine(CDbl(b.Ez).ToString(p))
                    sw.WriteLine(baffle_len.ToString(p))
                    sw.WriteLine(baffle_wid.ToString(p))
                    sw.WriteLine(CInt(IIf(b.allowFlow, CheckState.Checked, CheckState.Unchecked)))
                    sw.WriteLine(CDbl(b.percentOpenArea).ToString(p))
                    sw.WriteLine(b.POAUnit)
                    sw.WriteLine(b.color.ToArgb())
            End Select
        Catch ex As Exception
            MsgBox("Could not save the default: " & ex.Message, MsgBoxStyle.Exclamation, "CoolSim")
        Finally
            If Not sw Is Nothing Then sw.Close()
        End Try
    End Sub

    ' Opens a .def file for writing and fills the header lines its reader skips.
    Private Function defWriter(ByVal file As String, ByVal what As String, ByVal headerLines As Integer) As StreamWriter
        Dim sw As New StreamWriter(file, False)
        sw.WriteLine("************************************************************************")
        sw.WriteLine(("********************CoolSim Version " & getVersionString()).PadRight(72, "*"c))
        sw.WriteLine("************************************************************************")
        sw.WriteLine("************************************************************************")
        sw.WriteLine("*******This File is software generated, so do not edit this file*******")
        sw.WriteLine("************************************************************************")
        sw.WriteLine(("*************************DEFAULTS for " & what.ToUpper()).PadRight(72, "*"c))
        For i As Integer = 8 To headerLines
            sw.WriteLine("************************************************************************")
        Next
        Return sw
    End Function

    ' The performance curve lines that CRAC.def and SupCool.Def share after their first four.
    Private Sub defWriteCurveTail(ByVal sw As StreamWriter, ByVal pc As PerformCurve, ByVal p As System.Globalization.NumberFormatInfo)
        sw.WriteLine(pc.tstat.ToString(p))
        sw.WriteLine(pc.tstatu)
        sw.WriteLine(pc.retu)
        sw.WriteLine(pc.tempu)
        sw.WriteLine(pc.dropu)
        sw.WriteLine(pc.heatu)
        For i As Integer = 0 To pc.num - 1
            sw.WriteLine(pc.data1(i).ToString(p))
            sw.WriteLine(pc.data2(i).ToString(p))
            sw.WriteLine(pc.data3(i).ToString(p))
            sw.WriteLine(pc.data4(i).ToString(p))
            sw.WriteLine(pc.data5(i).ToString(p))
            sw.WriteLine(pc.atu(i))
            sw.WriteLine(pc.hru(i))
            sw.WriteLine(pc.stu(i))
            sw.WriteLine(pc.tdu(i))
        Next
    End Sub
#End Region

End Class
