' Holds the public properties of the rack builder form and the Load handler that prepares it.
' ObjRackBuilder must be assigned before the form loads, because its NoOfRacks sizes every
' per-rack array. Load zeroes those arrays, calls LoadRackInfo, and may replace each rack with
' default values. It then copies rack sizes and the server count, fills the server list from the
' user library folder, and runs GenrateBlank, GenrateGap and FillRackCombo. Any exception stops
' the load and its message is shown in a message box.
Imports System.Math
Imports System.IO
Imports System.IO.Directory
Imports System.IO.File
Imports System.Data.OleDb
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Xml.Serialization
Imports System.Drawing.Color
Partial Public Class RackBuilderForm
    Inherits System.Windows.Forms.Form

    Public Property ObjRackBuilder() As RackBuilderVO
        Get
            Return m_ObjRackBuilder
        End Get
        Set(ByVal Value As RackBuilderVO)
            m_ObjRackBuilder = Value
        End Set
    End Property

    Public Property ArrAllRackInfo() As Collections.ArrayList
        Get
            ' Creates the list on first read, so callers never get Nothing from this getter unless
            ' Nothing was assigned through the setter.
            If m_ArrAllRackInfo Is Nothing Then
                m_ArrAllRackInfo = New Collections.ArrayList
            End If
            Return m_ArrAllRackInfo
        End Get
        Set(ByVal Value As Collections.ArrayList)
            m_ArrAllRackInfo = Value
        End Set
    End Property

    Public Property frm() As Form
        Get
            Return m_frm
        End Get
        Set(ByVal Value As Form)
            m_frm = Value
        End Set
    End Property

    Public Property RBFlag() As Integer
        Get
            Return m_RBFlag
        End Get
        Set(ByVal Value As Integer)
            m_RBFlag = Value
        End Set
    End Property

#Region "Form Load"
    Private Sub RackBuilderForm_Load(ByVal sender As Object, ByVal e As EventArgs) _
    Handles MyBase.Load

        Try
            Dim i As Integer = 0

            ' Each array gets one slot per rack, so NoOfRacks = 3 gives indices 0 to 2. A
            ' NoOfRacks of 0 gives empty arrays and the loops below do not run.
            ReDim ArrRackInfo(ObjRackBuilder.NoOfRacks - 1)
            ReDim TotSize(ObjRackBuilder.NoOfRacks - 1)
            ReDim RackServers(ObjRackBuilder.NoOfRacks - 1)

            ' Column 0 of these two-column arrays holds the value and column 1 holds its unit.
            ReDim RackHeatLoad(ObjRackBuilder.NoOfRacks - 1, 1)
            ReDim RackFlowRate(ObjRackBuilder.NoOfRacks - 1, 1)


            Dim k As Integer = 0
            ' Every rack starts with no servers and zero load and flow, tagged with the current
            ' pwUnit and frUnit.
            For k = 0 To RackServers.Count - 1
                RackServers(k) = 0
                RackHeatLoad(k, 0) = 0
                RackHeatLoad(k, 1) = pwUnit
                RackFlowRate(k, 0) = 0
                RackFlowRate(k, 1) = frUnit
            Next
            rbtRackSummary.Checked = True
            ' LoadFlag and FirstTime stay 1 while loading and are reset at the end. The catch path
            ' skips that reset, so they remain 1 after a failed load.
            LoadFlag = 1

            'for project individual racks are always considered
            chkIndividual.Checked = True
            chkIndividual.Enabled = True
            FirstTime = 1

            LoadRackInfo()
            ' When SetDefaultFlag is 1 after LoadRackInfo, every rack slot is overwritten with the
            ' same default rack.
            If SetDefaultFlag = 1 Then
                For i = 0 To ArrRackInfo.Count - 1
                    Dim objRack As New RackBuilderVO
                    Dim ArrServer As New Collections.ArrayList

                    objRack.RackUnitName = ObjRackBuilder.RackUnitName
                    objRack.NoOfRacks = ObjRackBuilder.NoOfRacks
                    objRack.RackHeight = ObjRackBuilder.RackHeight
                    objRack.RackLength = ObjRackBuilder.RackLength
                    objRack.RackWidth = ObjRackBuilder.RackWidth
                    objRack.IndividualFlag = 1
                    objRack.ArrServerInfo = ArrServer

                    ' Defaults are written in fixed units first and then converted. For example,
                    ' 4000 in unit 1 is passed through returntoWatt and returnCCapUsingUnit to get
                    ' pwUnit. The unit field is updated only after each conversion.
                    objRack.HeatLoad = 4000
                    objRack.HeatLoadUnit = 1
                    objRack.HeatLoad = returnCCapUsingUnit(returntoWatt(objRack.HeatLoad, 1), pwUnit)
                    objRack.HeatLoadUnit = pwUnit
                    objRack.TempRise = 20
                    objRack.TempRiseUnit = 0
                    objRack.TempRise = returntempusingUnit(returntoKelvin(objRack.TempRise, 0), tmUnit)
                    objRack.TempRiseUnit = tmUnit

                    objRack.FlowRate = 0.2945
                    objRack.FlowRateUnit = 1
                    objRack.FlowRate = returnFlowUsingUnit(returnFlowtoSi(objRack.FlowRate, 1), frUnit)
                    objRack.FlowRateUnit = frUnit
                    objRack.ThermalSpec = 0

                    ArrRackInfo(i) = objRack

                    ' SetDefaults and these unit combo selections run once per rack, not once per
                    ' load.
                    SetDefaults()
                    cmbColHeatLoadUnit.SelectedIndex = pwUnit
                    cmbColFlowRateUnit.SelectedIndex = frUnit
                    cmbTotHeatLoadUnit.SelectedIndex = pwUnit
                    cmbTotFlowRateUnit.SelectedIndex = frUnit
                Next
            End If

            ' Slots left Nothing are skipped. Each filled slot overwrites txtTotNoOfServers, so
            ' the box shows the last filled rack's TotServers.
            For i = 0 To ArrRackInfo.Count - 1
                Dim objRack As New RackBuilderVO
                If ArrRackInfo(i) IsNot Nothing Then
                    objRack = ArrRackInfo(i)
                    TotSize(i) = objRack.TotSizeofRack
                    txtTotNoOfServers.Text = objRack.TotServers
                End If
            Next
            ' Because the loop variables are block-scoped, this resets the form-level objRack to
            ' an empty rack.
            objRack = New RackBuilderVO
            OldLable = New Label
            ' A new Label has Left 0, so OldLable starts at the bottom edge of pnlRack with Left
            ' -1.
            OldLable.Top = pnlRack.Height
            OldLable.Left = OldLable.Left - 1
            'Call the function to get the library path
            path_lib = findDir()

            'This is the library folder where all the servers of primary rack will be copied.IN work folder rack folder is created it will be created with rack no.
            libstr = getUserWorkingDir() + "\CoolSim_Files\User_Lib\Server_Lib"
            ' Server choices come from the Server_Lib folder under the user working directory
            ' built above.
            FillServerList(libstr)
            GenrateBlank()
            GenrateGap()
            FillRackCombo()

            LoadFlag = 0
            FirstTime = 0

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
#End Region

End Class
