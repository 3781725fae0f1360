''' <summary>
''' Holds the settings for a group of racks: a unit name, width, height and length, a rack count
''' with a list of individual rack names, a rack size, a list of server information, stored totals,
''' a flag, a thermal specification with three value and unit pairs, and separate unit codes for the
''' rack and rack row. Every property only stores and returns its field; no total, count or unit is
''' computed or checked here. Callers must keep NoOfRacks, TotServers and TotSizeofRack in line with
''' the lists they describe.
''' </summary>
Public Class RackBuilderVO

    Dim m_RackUnitName As String
    Dim m_RackWidth As Double
    Dim m_RackHeight As Double
    Dim m_RackLength As Double
    ''' <summary>
    ''' NoOfRacks is a plain integer and is not updated when names are added to IndvRackNames.
    ''' </summary>
    Dim m_NoOfRacks As Integer
    ''' <summary>
    ''' This list is created with the object and starts empty, so it can be read straight away.
    ''' </summary>
    Dim m_IndvRackNames As New ArrayList
    Dim m_SizeOfRack As Integer
    ''' <summary>
    ''' Unlike IndvRackNames, this list is not created here; it stays Nothing until assigned, so
    ''' reading its Count first throws a NullReferenceException.
    ''' </summary>
    Dim m_ArrServerInfo As ArrayList

    ''' <summary>
    ''' Stored totals, not derived from ArrServerInfo or SizeOfRack; each stays 0 until a caller
    ''' sets it.
    ''' </summary>
    Dim m_TotServers As Integer
    Dim m_TotSizeofRack As Integer

    ''' <summary>
    ''' An integer flag with no range check; it starts at 0.
    ''' </summary>
    Dim m_IndividualFlag As Integer

    'Thermal Specification
    Dim m_ThermalSpec As Integer
    ''' <summary>
    ''' Heat load, temperature rise and flow rate, each followed by its own integer unit code; the
    ''' values are never converted.
    ''' </summary>
    Dim m_HeatLoad As Double
    Dim m_HeatLoadUnit As Integer
    Dim m_TempRise As Double
    Dim m_TempRiseUnit As Integer
    Dim m_FlowRate As Double
    Dim m_FlowRateUnit As Integer

    Dim m_ThermalSpeciFlag As Integer 'Thermal or Airflow
    ''' <summary>
    ''' Unit codes for the rack and for the rack row; they are separate from HeatLoadUnit and
    ''' FlowRateUnit, and setting one never changes another.
    ''' </summary>
    Dim m_RackHeatLoadUnit As Integer
    Dim m_RackFlowRateUnit As Integer
    Dim m_RackRowHeatLoadUnit As Integer
    Dim m_RackRowFlowRateUnit As Integer

    Public Property RackUnitName() As String
        Get
            Return (m_RackUnitName)
        End Get
        Set(ByVal value As String)
            m_RackUnitName = value
        End Set
    End Property
    Public Property RackWidth() As Double
        Get
            Return (m_RackWidth)
        End Get
        Set(ByVal value As Double)
            m_RackWidth = value
        End Set
    End Property
    Public Property RackHeight() As Double
        Get
            Return (m_RackHeight)
        End Get
        Set(ByVal value As Double)
            m_RackHeight = value
        End Set
    End Property
    Public Property RackLength() As Double
        Get
            Return (m_RackLength)
        End Get
        Set(ByVal value As Double)
            m_RackLength = value
        End Set
    End Property
    Public Property NoOfRacks() As Integer
        Get
            Return (m_NoOfRacks)
        End Get
        Set(ByVal value As Integer)
            m_NoOfRacks = value
        End Set
    End Property
    ''' <summary>
    ''' The getter returns the list itself, so items a caller adds are held in this object.
    ''' </summary>
    Public Property IndvRackNames() As ArrayList
        Get
            Return (m_IndvRackNames)
        End Get
        Set(ByVal Value As ArrayList)
            m_IndvRackNames = Value
        End Set
    End Property
    Public Property SizeOfRack() As Integer
        Get
            Return (m_SizeOfRack)
        End Get
        Set(ByVal value As Integer)
            m_SizeOfRack = value
        End Set
    End Property
    ''' <summary>
    ''' Returns whatever list was last assigned, or Nothing if none has been.
    ''' </summary>
    Public Property ArrServerInfo() As ArrayList
        Get
            Return (m_ArrServerInfo)
        End Get
        Set(ByVal Value As ArrayList)
            m_ArrServerInfo = Value
        End Set
    End Property
    Public Property TotServers() As Integer
        Get
            Return (m_TotServers)
        End Get
        Set(ByVal Value As Integer)
            m_TotServers = Value
        End Set
    End Property
    Public Property TotSizeofRack() As Integer
        Get
            Return (m_TotSizeofRack)
        End Get
        Set(ByVal Value As Integer)
            m_TotSizeofRack = Value
        End Set
    End Property
    Public Property IndividualFlag() As Integer
        Get
            Return (m_IndividualFlag)
        End Get
        Set(ByVal Value As Integer)
            m_IndividualFlag = Value
        End Set
    End Property

    Public Property ThermalSpec() As Integer
        Get
            Return (m_ThermalSpec)
        End Get
        Set(ByVal Value As Integer)
            m_ThermalSpec = Value
        End Set
    End Property

    Public Property HeatLoad() As Double
        Get
            Return (m_HeatLoad)
        End Get
        Set(ByVal Value As Double)
            m_HeatLoad = Value
        End Set
    End Property
    Public Property HeatLoadUnit() As Integer
        Get
            Return (m_HeatLoadUnit)
        End Get
        Set(ByVal Value As Integer)
            m_HeatLoadUnit = Value
        End Set
    End Property

    Public Property TempRise() As Double
        Get
            Return (m_TempRise)
        End Get
        Set(ByVal Value As Double)
            m_TempRise = Value
        End Set
    End Property
    Public Property TempRiseUnit() As Integer
        Get
            Return (m_TempRiseUnit)
        End Get
        Set(ByVal Value As Integer)
            m_TempRiseUnit = Value
        End Set
    End Property

    Public Property FlowRate() As Double
        Get
            Return (m_FlowRate)
        End Get
        Set(ByVal Value As Double)
            m_FlowRate = Value
        End Set
    End Property
    Public Property FlowRateUnit() As Integer
        Get
            Return (m_FlowRateUnit)
        End Get
        Set(ByVal Value As Integer)
            m_FlowRateUnit = Value
        End Set
    End Property

    Public Property ThermalSpeciFlag() As Integer
        Get
            Return (m_ThermalSpeciFlag)
        End Get
        Set(ByVal Value As Integer)
            m_ThermalSpeciFlag = Value
        End Set
    End Property
    Public Property RackHeatLoadUnit() As Integer
        Get
            Return (m_RackHeatLoadUnit)
        End Get
        Set(ByVal Value As Integer)
            m_RackHeatLoadUnit = Value
        End Set
    End Property

    Public Property RackFlowRateUnit() As Integer
        Get
            Return (m_RackFlowRateUnit)
        End Get
        Set(ByVal Value As Integer)
            m_RackFlowRateUnit = Value
        End Set
    End Property

    Public Property RackRowHeatLoadUnit() As Integer
        Get
            Return (m_RackRowHeatLoadUnit)
        End Get
        Set(ByVal Value As Integer)
            m_RackRowHeatLoadUnit = Value
        End Set
    End Property

    Public Property RackRowFlowRateUnit() As Integer
        Get
            Return (m_RackRowFlowRateUnit)
        End Get
        Set(ByVal Value As Integer)
            m_RackRowFlowRateUnit = Value
        End Set
    End Property



End Class
