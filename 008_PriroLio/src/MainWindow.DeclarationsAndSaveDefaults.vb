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
    Dim frm26 As AssessmentReportForm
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
    ' Writes the edited object's values, as the edit panel shows them, into its .def file under
    ' CoolSim_Files\CoolSim_Def, line for line in the order Form1_Load reads them back into the
    ' create panel. A line that the edit panel does not show keeps the current default.
    Private Sub editSaveasDefBttn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles editSaveasDefBttn.Click
        Dim use_dir As String = getUserWorkingDir() & "\CoolSim_Files\CoolSim_Def"
        Dim p As New System.Globalization.NumberFormatInfo
        p.NumberDecimalSeparator = "."
        Dim n = Function(t As String) Convert.ToString(CDbl(t), p)
        Dim sw As StreamWriter = Nothing
        Dim i As Integer
        Try
            Directory.CreateDirectory(use_dir)
            Select Case CStr(editobjTypeInput.SelectedItem)
                Case "ROOM"
                    sw = defWriter(use_dir & "\Room.def", "Room", 8)
                    sw.WriteLine(editroomName.Text)
                    sw.WriteLine(n(editroomlen.Text))
                    sw.WriteLine(n(editroomWid.Text))
                    sw.WriteLine(n(editroomHgh.Text))
                    sw.WriteLine(n(editroompt.Text))
                    sw.WriteLine(editroomlenUnit.SelectedIndex)
                    sw.WriteLine(editroomWidUnit.SelectedIndex)
                    sw.WriteLine(editroomHghUnit.SelectedIndex)
                    sw.WriteLine(editroomptUnit.SelectedIndex)
                    sw.WriteLine(editRoomColor.BackColor.ToArgb())
                    sw.WriteLine(objRoom.RoomLayout)
                    sw.WriteLine(Convert.ToString(objRoom.Tileoffsetx, p))
                    sw.WriteLine(objRoom.Tileoffsetxunit)
                    sw.WriteLine(Convert.ToString(objRoom.Tileoffsetz, p))
                    sw.WriteLine(objRoom.Tileoffsetzunit)
                    sw.WriteLine(DO_TILE_SNAP)
                Case "Supplemental Cooling"
                    sw = defWriter(use_dir & "\SupCool.Def", "Supplemental Cooling", 8)
                    sw.WriteLine(editSupAlign.SelectedIndex)
                    sw.WriteLine(editSupNum.Text)
                    sw.WriteLine(n(editSupThermoStat.Text))
                    sw.WriteLine(editSupThermoStatUnit.SelectedIndex)
                    sw.WriteLine(editSupFlowDir.SelectedIndex)
                    sw.WriteLine(editSupCoolSpec.SelectedIndex)
                    sw.WriteLine(editsupcoolOn.Checked)
                    sw.WriteLine(n(editSupFlowRate.Text))
                    sw.WriteLine(editSupFlowRateUnit.SelectedIndex)
                    sw.WriteLine(n(editSupTempDrop.Text))
                    sw.WriteLine(editSupTempDropUnit.SelectedIndex)
                    sw.WriteLine(n(editSupSupTemp.Text))
                    sw.WriteLine(editSupSupTempUnit.SelectedIndex)
                    sw.WriteLine(editSupCoolCap.Text)
                    sw.WriteLine(editSupCoolCapUnit.SelectedIndex)
                    Dim pc As PerformCurve = SupCoolobject(SupCool_id).pcurve
                    sw.WriteLine(pc.num)
                    sw.WriteLine(pc.method)
                    sw.WriteLine(Convert.ToString(pc.flowRate, p))
                    sw.WriteLine(pc.flowRateUnit)
                    defWriteCurveTail(sw, pc, p)
                    sw.WriteLine(editSupMake.SelectedIndex)
                    sw.WriteLine(editSupModel.SelectedIndex)
                    sw.WriteLine(editXDVLoc.SelectedIndex)
                    sw.WriteLine(editXDVStacked.Checked)
                    sw.WriteLine(n(editXDVStartY.Text))
                    sw.WriteLine(editXDVStartXunit.SelectedIndex)
                    sw.WriteLine(editXDVStartYunit.SelectedIndex)
                    sw.WriteLine(editXDVStartZunit.SelectedIndex)
                    sw.WriteLine(n(editXDOStartY.Text))
                    sw.WriteLine(editXDOStartXunit.SelectedIndex)
                    sw.WriteLine(editXDOStartYunit.SelectedIndex)
                    sw.WriteLine(editXDOStartZunit.SelectedIndex)
                    sw.WriteLine(n(editDiffStartY.Text))
                    sw.WriteLine(editDiffStartXunit.SelectedIndex)
                    sw.WriteLine(editDiffStartYunit.SelectedIndex)
                    sw.WriteLine(editDiffStartZunit.SelectedIndex)
                    sw.WriteLine(n(editDiffLen.Text))
                    sw.WriteLine(n(editDiffWid.Text))
                    sw.WriteLine(n(editDiffHgh.Text))
                    sw.WriteLine(editDiffLenunit.SelectedIndex)
                    sw.WriteLine(editDiffWidunit.SelectedIndex)
                    sw.WriteLine(editDiffHghunit.SelectedIndex)
                    sw.WriteLine(editSupColor.BackColor.ToArgb())
                    sw.WriteLine(editSupinds.Checked)
                    sw.WriteLine(editSupFlowDir.SelectedIndex)
                    sw.WriteLine(editsupcoolFanNum.SelectedIndex)
                    sw.WriteLine(editsupCoolFreq.SelectedIndex)
                    sw.WriteLine(editsupCoolFreq.SelectedIndex)
                Case "CRAC"
                    Dim c As crack = crackObject(Crac_id)
                    sw = defWriter(use_dir & "\CRAC.def", "CRAC", 9)
                    sw.WriteLine(c.cracLibType)
                    sw.WriteLine(c.cracLib)
                    sw.WriteLine(c.heattype.met)
                    sw.WriteLine(crac_Loc)
                    sw.WriteLine(n(editCrackXInput.Text))
                    sw.WriteLine(n(editCrackYInput.Text))
                    sw.WriteLine(n(editCrackLenInput.Text))
                    sw.WriteLine(n(editCrackWidInput.Text))
                    sw.WriteLine(n(editCrackHghInput.Text))
                    sw.WriteLine(editCrackXUnit.SelectedIndex)
                    sw.WriteLine(editCrackYUnit.SelectedIndex)
                    sw.WriteLine(editCracklenUnit.SelectedIndex)
                    sw.WriteLine(editCrackWidUnit.SelectedIndex)
                    sw.WriteLine(editCrackHghUnit.SelectedIndex)
                    sw.WriteLine(editCrackStatus.SelectedIndex)
                    sw.WriteLine(CInt(editVaneCheck.CheckState))
                    sw.WriteLine(CracFLowType.SelectedIndex)
                    sw.WriteLine(editfrontflowdir.SelectedItem)
                    If editVaneCheck.Checked Then
                        sw.WriteLine(editVaneCurveFlow.Items.Count)
                        For i = 0 To editVaneCurveFlow.Items.Count - 1
                            sw.WriteLine(editVaneCurveFlow.Items(i))
                        Next
                        sw.WriteLine(editVaneCurveFlow.SelectedItem)
                    End If
                    sw.WriteLine(n(editCrackairflowInput.Text))
                    sw.WriteLine(editCrackairflowUnit.SelectedIndex)
                    sw.WriteLine(editCrackCCspec.SelectedIndex)
                    sw.WriteLine(n(editCrackHeatRejecInput.Text))
                    sw.WriteLine(editCrackHeatRejecUnit.SelectedIndex)
                    sw.WriteLine(n(editCrackTempDropInput.Text))
                    sw.WriteLine(editCrackTempDropUnit.SelectedIndex)
                    sw.WriteLine(n(editCrackSupTempInput.Text))
                    sw.WriteLine(editCrackSupTempUnit.SelectedIndex)
                    sw.WriteLine(c.pCurve.num)
                    sw.WriteLine(Convert.ToString(c.pCurve.flowRate, p))
                    sw.WriteLine(c.pCurve.flowRateUnit)
                    sw.WriteLine(c.pCurve.method)
                    defWriteCurveTail(sw, c.pCurve, p)
                    sw.WriteLine(c.inl.num)
                    sw.WriteLine(Convert.ToString(c.inl.len, p))
                    sw.WriteLine(Convert.ToString(c.inl.wid, p))
                    sw.WriteLine(c.inl.lunit)
                    sw.WriteLine(c.inl.wunit)
                    For i = 0 To c.inl.num - 1
                        sw.WriteLine(Convert.ToString(c.inl.offx(i), p))
                        sw.WriteLine(c.inl.offxu(i))
                        sw.WriteLine(Convert.ToString(c.inl.offz(i), p))
                        sw.WriteLine(c.inl.offzu(i))
                    Next
                    sw.WriteLine(c.out.num)
                    sw.WriteLine(Convert.ToString(c.out.len, p))
                    sw.WriteLine(Convert.ToString(c.out.wid, p))
                    sw.WriteLine(c.out.lunit)
                    sw.WriteLine(c.out.wunit)
                    For i = 0 To c.out.num - 1
                        sw.WriteLine(Convert.ToString(c.out.offx(i), p))
                        sw.WriteLine(c.out.offxu(i))
                        sw.WriteLine(Convert.ToString(c.out.offz(i), p))
                        sw.WriteLine(c.out.offzu(i))
                    Next
                    sw.WriteLine(editCrackColor.BackColor.ToArgb())
                    sw.WriteLine(c.libcool)
                    sw.WriteLine(c.libtempdrop)
                    sw.WriteLine(c.libperform)
                    sw.WriteLine(c.libsuptemp)
                    sw.WriteLine(CracSpeciModule.libcool)
                    sw.WriteLine(CracSpeciModule.libtempdrop)
                    sw.WriteLine(CracSpeciModule.libsuptemp)
                Case "CABLE CUTOUT"
                    sw = defWriter(use_dir & "\Cable.def", "Cable Cutout", 9)
                    sw.WriteLine(n(editCableLen.Text))
                    sw.WriteLine(n(editCableWid.Text))
                    sw.WriteLine(n(editCableXDist.Text))
                    sw.WriteLine(n(editCableZDist.Text))
                    sw.WriteLine(editCableLenunit.SelectedIndex)
                    sw.WriteLine(editCableWidunit.SelectedIndex)
                    sw.WriteLine(editCableXUnit.SelectedIndex)
                    sw.WriteLine(editCableZUnit.SelectedIndex)
                    sw.WriteLine(editCableOpenunit.SelectedIndex)
                    sw.WriteLine(editCableOpen.Text)
                    sw.WriteLine(editCableColor.BackColor.ToArgb())
                Case "GRILL"
                    sw = defWriter(use_dir & "\Grill.def", "Grill", 12)
                    sw.WriteLine(n(editGrilLen.Text))
                    sw.WriteLine(n(editGrilWid.Text))
                    sw.WriteLine(editGrillunit.SelectedIndex)
                    sw.WriteLine(editGrilwunit.SelectedIndex)
                    sw.WriteLine(n(editgrilperopenArea.Text))
                    sw.WriteLine(editGrilColor.BackColor.ToArgb())
                Case "ROW OF RACK"
                    Dim r As Rack = rackObject(Rack_id)
                    sw = defWriter(use_dir & "\Rack.def", "Row of Racks", 8)
                    sw.WriteLine(editRackAlign.SelectedIndex)
                    sw.WriteLine(editracknum.Text)
                    sw.WriteLine(createCableUnderRack.Checked)
                    sw.WriteLine(n(createPerofRackFlow.Text))
                    sw.WriteLine(createPerofRackFlowunit.SelectedIndex)
                    sw.WriteLine(n(editRackAirFlowInput.Text))
                    sw.WriteLine(editRackAirFlowUnit.SelectedIndex)
                    sw.WriteLine(n(editRackLen.Text))
                    sw.WriteLine(n(editRackWid.Text))
                    sw.WriteLine(n(editRackHgh.Text))
                    sw.WriteLine(n(editRackXDistInput.Text))
                    sw.WriteLine(n(editRackZDistInput.Text))
                    sw.WriteLine(editRacklunit.SelectedIndex)
                    sw.WriteLine(editRackwunit.SelectedIndex)
                    sw.WriteLine(editRackhunit.SelectedIndex)
                    sw.WriteLine(editRackXDistUnit.SelectedIndex)
                    sw.WriteLine(editRackZDistUnit.SelectedIndex)
                    sw.WriteLine(editRackAirflow.SelectedIndex)
                    sw.WriteLine(CInt(editindividualRack.CheckState))
                    sw.WriteLine(editRacktype.SelectedIndex)
                    sw.WriteLine(editRackThermalCond.SelectedIndex)
                    sw.WriteLine(n(editRackHeatLoadInput.Text))
                    sw.WriteLine(editRackHeatLoadUnit.SelectedIndex)
                    sw.WriteLine(n(editRackExpectRise.Text))
                    sw.WriteLine(editRackExpectRiseUnit.SelectedIndex)
                    sw.WriteLine(n(editRackTempRiseInput.Text))
                    sw.WriteLine(editRackTempRiseUnit.SelectedIndex)
                    sw.WriteLine(editRackColor.BackColor.ToArgb())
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
                        sw.WriteLine(Convert.ToString(r.cable.perflow(i), p))
                        sw.WriteLine(Convert.ToString(r.cable.lofcab(i), p))
                        sw.WriteLine(Convert.ToString(r.cable.wofcab(i), p))
                    Next
                Case "VENT TILES"
                    sw = defWriter(use_dir & "\Tile.def", "Vent Tiles", 8)
                    sw.WriteLine(editTileAlign.SelectedIndex)
                    sw.WriteLine(editTileNum.Text)
                    sw.WriteLine(n(editTileXDistInput.Text))
                    sw.WriteLine(n(editTileZDistInput.Text))
                    sw.WriteLine(editTileXDistUnit.SelectedIndex)
                    sw.WriteLine(editTileZDistUnit.SelectedIndex)
                    sw.WriteLine(CInt(editindividualtile.CheckState))
                    sw.WriteLine(editTileopenAreaInput.Text)
                    sw.WriteLine(editTileOpenAreaUnit.SelectedIndex)
                    sw.WriteLine(editTileColor.BackColor.ToArgb())
                Case "BLOCK"
                    Dim b As block = blockObject(Block_id)
                    sw = defWriter(use_dir & "\Block.def", "Block", 8)
                    sw.WriteLine(editBlockLocation.SelectedIndex)
                    sw.WriteLine(editBlockType.SelectedIndex)
                    sw.WriteLine(b.new_loc)
                    If editBlockType.SelectedIndex = 0 Then
                        sw.WriteLine(n(editblockLenInput.Text))
                        sw.WriteLine(n(editblockWidInput.Text))
                        sw.WriteLine(n(editblockHghInput.Text))
                        sw.WriteLine(n(editblockXDistInput.Text))
                        sw.WriteLine(n(editBlockYDistInput.Text))
                        sw.WriteLine(n(editblockZDistInput.Text))
                        sw.WriteLine(editblockLenUnit.SelectedIndex)
                        sw.WriteLine(editblockWidUnit.SelectedIndex)
                        sw.WriteLine(editblockHghUnit.SelectedIndex)
                        sw.WriteLine(editblockXDistUnit.SelectedIndex)
                        sw.WriteLine(editBlockYDistUnit.SelectedIndex)
                        sw.WriteLine(editblockZDistUnit.SelectedIndex)
                    ElseIf editBlockType.SelectedIndex = 1 Then
                        sw.WriteLine(b.cyl.vert)
                        If b.cyl.vert Then
                            sw.WriteLine(n(editBlockHgh.Text))
                            sw.WriteLine(n(editBlockXcent.Text))
                            sw.WriteLine(n(editBlockYcent.Text))
                            sw.WriteLine(n(editBlockZcent.Text))
                            sw.WriteLine(n(editBlockRad.Text))
                            sw.WriteLine(editBlockHghCylUnit.SelectedIndex)
                            sw.WriteLine(editBlockXcentUnit.SelectedIndex)
                            sw.WriteLine(editBlockYcentUnit.SelectedIndex)
                            sw.WriteLine(editBlockZcentUnit.SelectedIndex)
                            sw.WriteLine(editBlockRadUnit.SelectedIndex)
                        Else
                            sw.WriteLine(editblockplane.SelectedIndex)
                            If editblockplane.SelectedIndex = 0 Then
                                sw.WriteLine(n(editcylxyplanexinput.Text))
                                sw.WriteLine(n(editcylxyplaneyinput.Text))
                                sw.WriteLine(n(editcylxyplanezinput.Text))
                                sw.WriteLine(n(editcylxyplanerinput.Text))
                                sw.WriteLine(n(editcylxyplanehinput.Text))
                                sw.WriteLine(editcylxyplanexunit.SelectedIndex)
                                sw.WriteLine(editcylxyplaneyunit.SelectedIndex)
                                sw.WriteLine(editcylxyplanezunit.SelectedIndex)
                                sw.WriteLine(editcylxyplanerunit.SelectedIndex)
                                sw.WriteLine(editcylxyplanehunit.SelectedIndex)
                            ElseIf editblockplane.SelectedIndex = 1 Then
                                sw.WriteLine(n(editcylyzplanexinput.Text))
                                sw.WriteLine(n(editcylyzplaneyinput.Text))
                                sw.WriteLine(n(editcylyzplanezinput.Text))
                                sw.WriteLine(n(editcylyzplanerinput.Text))
                                sw.WriteLine(n(editcylyzplanehinput.Text))
                                sw.WriteLine(editcylyzplanexunit.SelectedIndex)
                                sw.WriteLine(editcylyzplaneyunit.SelectedIndex)
                                sw.WriteLine(editcylyzplanezunit.SelectedIndex)
                                sw.WriteLine(editcylyzplanerunit.SelectedIndex)
                                sw.WriteLine(editcylyzplanehunit.SelectedIndex)
                            End If
                        End If
                    ElseIf editBlockType.SelectedIndex = 2 Then
                        sw.WriteLine(b.poly.type)
                        If b.poly.type = 0 Then
                            sw.WriteLine(True)
                            sw.WriteLine(editBlocknumSides.Text)
                            sw.WriteLine(n(editblockReghgh.Text))
                            sw.WriteLine(n(editblockreglen.Text))
                            sw.WriteLine(n(editblockstartX.Text))
                            sw.WriteLine(n(editBlockstartY.Text))
                            sw.WriteLine(n(editBlockstartZ.Text))
                            sw.WriteLine(editBlockSXUnit.SelectedIndex)
                            sw.WriteLine(editBlockSYUnit.SelectedIndex)
                            sw.WriteLine(editBlockSZUnit.SelectedIndex)
                            sw.WriteLine(editBlockHghregUnit.SelectedIndex)
                            sw.WriteLine(editblockreglenunit.SelectedIndex)
                        ElseIf b.poly.type = 1 Then
                            sw.WriteLine(True)
                            sw.WriteLine(n(editBlockIrregHgh.Text))
                            sw.WriteLine(editBlockIrregHghUnit.SelectedIndex)
                            sw.WriteLine(b.poly.irreg.num)
                            For i = 0 To b.poly.irreg.num - 1
                                sw.WriteLine("Vertex" & (i + 1))
                                sw.WriteLine(Convert.ToString(b.poly.irreg.vert(i).x, p))
                                sw.WriteLine(Convert.ToString(b.poly.irreg.vert(i).y, p))
                                sw.WriteLine(Convert.ToString(b.poly.irreg.vert(i).z, p))
                                sw.WriteLine(b.poly.irreg.vert(i).xunit)
                                sw.WriteLine(b.poly.irreg.vert(i).yunit)
                                sw.WriteLine(b.poly.irreg.vert(i).zunit)
                            Next
                        End If
                    End If
                    sw.WriteLine(n(editblockheatgenInput.Text))
                    sw.WriteLine(editBlockHeatGenUnit.SelectedIndex)
                    sw.WriteLine(editblockflowRateUnit.SelectedIndex)
                    sw.WriteLine(n(editblockflowRate.Text))
                    sw.WriteLine(editBlockColor.BackColor.ToArgb())
                Case "BAFFLE"
                    sw = defWriter(use_dir & "\Baffle.def", "Baffle", 8)
                    sw.WriteLine(editbaffleLocation.SelectedIndex)
                    sw.WriteLine(editbafflePlane.SelectedIndex)
                    sw.WriteLine(editbafflestartXUnit.SelectedIndex)
                    sw.WriteLine(editbaffleEndXUnit.SelectedIndex)
                    sw.WriteLine(editbafflestartYUnit.SelectedIndex)
                    sw.WriteLine(editbaffleEndYUnit.SelectedIndex)
                    sw.WriteLine(editbafflestartZUnit.SelectedIndex)
                    sw.WriteLine(editbaffleEndZUnit.SelectedIndex)
                    sw.WriteLine(n(editbafflestartX.Text))
                    sw.WriteLine(n(editbaffleEndX.Text))
                    sw.WriteLine(n(editbafflestartY.Text))
                    sw.WriteLine(n(editbaffleEndY.Text))
                    sw.WriteLine(n(editbafflestartZ.Text))
                    sw.WriteLine(n(editbaffleEndZ.Text))
                    sw.WriteLine(Convert.ToString(baffle_len, p))
                    sw.WriteLine(Convert.ToString(baffle_wid, p))
                    sw.WriteLine(CInt(editbaffleAllowFlowInput.CheckState))
                    sw.WriteLine(n(editBafflePerOpenAreaInput.Text))
                    sw.WriteLine(editBafflePerOpenAreaUnit.SelectedIndex)
                    sw.WriteLine(editBaffleColor.BackColor.ToArgb())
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
        sw.WriteLine(Convert.ToString(pc.tstat, p))
        sw.WriteLine(pc.tstatu)
        sw.WriteLine(pc.retu)
        sw.WriteLine(pc.tempu)
        sw.WriteLine(pc.dropu)
        sw.WriteLine(pc.heatu)
        For i As Integer = 0 To pc.num - 1
            sw.WriteLine(Convert.ToString(pc.data1(i), p))
            sw.WriteLine(Convert.ToString(pc.data2(i), p))
            sw.WriteLine(Convert.ToString(pc.data3(i), p))
            sw.WriteLine(Convert.ToString(pc.data4(i), p))
            sw.WriteLine(Convert.ToString(pc.data5(i), p))
            sw.WriteLine(pc.atu(i))
            sw.WriteLine(pc.hru(i))
            sw.WriteLine(pc.stu(i))
            sw.WriteLine(pc.tdu(i))
        Next
    End Sub
#End Region

End Class
