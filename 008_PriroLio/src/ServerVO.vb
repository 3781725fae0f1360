''' <summary>
''' Holds the data for one server: make, model, name, size, a thermal specification code with heat
''' load, temperature rise and flow rate and their unit codes, start and end locations, x, y1, y2
''' and z coordinates, a last block flag, a type text, and a derated heat load with its percentage.
''' Each property stores and returns its field exactly as set, with no checks or calculations.
''' Values that look linked, such as the locations and the y coordinates, or the heat load and its
''' derated form, are never derived from each other here, so callers must set each one.
''' </summary>
Public Class ServerVO

    'serverproperties
    Dim m_Make As String
    Dim m_Model As String
    Dim m_Name As String
    ''' <summary>
    ''' Size is an integer with no range check; zero and negative values are kept.
    ''' </summary>
    Dim m_Size As Integer
    ''' <summary>
    ''' An integer code stored with all three thermal value and unit pairs; every pair is held no
    ''' matter which code is set.
    ''' </summary>
    Dim m_ThermalSpec As Integer
    Dim m_HeatLoad As Double
    Dim m_HeatLoadUnit As Integer
    Dim m_TempRise As Double
    Dim m_TempRiseUnit As Integer
    Dim m_FlowRate As Double
    Dim m_FlowRateUnit As Integer
    ''' <summary>
    ''' Start and end locations are separate integers; nothing checks that the end is not below the
    ''' start.
    ''' </summary>
    Dim m_StartLocation As Integer
    Dim m_EndLocation As Integer
    ''' <summary>
    ''' Coordinates stored as given; y1 and y2 are two independent values and are not worked out
    ''' from StartLocation or EndLocation.
    ''' </summary>
    Dim m_x As Double
    Dim m_y1 As Double
    Dim m_y2 As Double
    Dim m_z As Double

    ''' <summary>
    ''' An integer flag, 0 until set.
    ''' </summary>
    Dim m_LastBlockFlag As Integer
    Dim m_Type As String ' rack server, tower server, rack type1.
    'Time-based Server Heat load properties
    Dim m_DeratedHeatLoad As Double
    Dim m_DeratedPerc As Double

    Public Property Make() As String
        Get
            Return (m_Make)
        End Get
        Set(ByVal Value As String)
            m_Make = Value
        End Set
    End Property
    Public Property Model() As String
        Get
            Return (m_Model)
        End Get
        Set(ByVal Value As String)
            m_Model = Value
        End Set
    End Property
    Public Property Name() As String
        Get
            Return (m_Name)
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property
    Public Property Size() As Integer
        Get
            Return (m_Size)
        End Get
        Set(ByVal Value As Integer)
            m_Size = Value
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
    Public Property StartLocation() As Integer
        Get
            Return (m_StartLocation)
        End Get
        Set(ByVal Value As Integer)
            m_StartLocation = Value
        End Set
    End Property
    Public Property EndLocation() As Integer
        Get
            Return (m_EndLocation)
        End Get
        Set(ByVal Value As Integer)
            m_EndLocation = Value
        End Set
    End Property
    Public Property x() As Double
        Get
            Return (m_x)
        End Get
        Set(ByVal Value As Double)
            m_x = Value
        End Set
    End Property
    Public Property y1() As Double
        Get
            Return (m_y1)
        End Get
        Set(ByVal Value As Double)
            m_y1 = Value
        End Set
    End Property
    Public Property y2() As Double
        Get
            Return (m_y2)
        End Get
        Set(ByVal Value As Double)
            m_y2 = Value
        End Set
    End Property
    Public Property z() As Double
        Get
            Return (m_z)
        End Get
        Set(ByVal Value As Double)
            m_z = Value
        End Set
    End Property

    Public Property LastBlockFlag() As Integer
        Get
            Return (m_LastBlockFlag)
        End Get
        Set(ByVal Value As Integer)
            m_LastBlockFlag = Value
        End Set
    End Property
    Public Property Type() As String
        Get
            Return (m_Type)
        End Get
        Set(ByVal Value As String)
            m_Type = Value
        End Set
    End Property

    Public Property DeratedHeatLoad() As Double
        Get
            Return (m_DeratedHeatLoad)
        End Get
        Set(ByVal Value As Double)
            m_DeratedHeatLoad = Value
        End Set
    End Property
    Public Property DeratedPerc() As Double
        Get
            Return (m_DeratedPerc)
        End Get
        Set(ByVal Value As Double)
            m_DeratedPerc = Value
        End Set
    End Property

End Class
