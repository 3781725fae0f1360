''' <summary>
''' Holds a box's length, width and height and its X, Y and Z distances, each paired with its own
''' integer unit code. All twelve fields are private and reached only through plain Get/Set
''' properties that store and return values unchanged. Nothing converts between units or checks
''' ranges, so zero or negative sizes are kept as given, and a consumer must read every value
''' together with its matching unit code.
''' </summary>
Public Class CuboidVO
    Private m_length As Double
    Private m_width As Double
    Private m_height As Double
    ''' <summary>
    ''' The three distances are stored apart from the size fields; changing the length, width or
    ''' height never moves them.
    ''' </summary>
    Private m_Xdist As Double
    Private m_Ydist As Double
    Private m_Zdist As Double
    ''' <summary>
    ''' Six unit codes, one per value above in the same order (length, width, height, X, Y, Z); each
    ''' starts at 0 and none is checked or applied here.
    ''' </summary>
    Private m_lUnit As Integer
    Private m_wUnit As Integer
    Private m_hUnit As Integer
    Private m_xUnit As Integer
    Private m_yunit As Integer
    Private m_zUnit As Integer

    ''' <summary>
    ''' Returns the stored length as set; the parentheses around the field in each getter do not
    ''' change the value.
    ''' </summary>
    Public Property length() As Double
        Get
            Return (m_length)
        End Get
        Set(ByVal Value As Double)
            m_length = Value
        End Set
    End Property
    Public Property width() As Double
        Get
            Return (m_width)
        End Get
        Set(ByVal Value As Double)
            m_width = Value
        End Set
    End Property
    Public Property height() As Double
        Get
            Return (m_height)
        End Get
        Set(ByVal Value As Double)
            m_height = Value
        End Set
    End Property
    Public Property Xdist() As Double
        Get
            Return (m_Xdist)
        End Get
        Set(ByVal Value As Double)
            m_Xdist = Value
        End Set
    End Property
    Public Property Ydist() As Double
        Get
            Return (m_Ydist)
        End Get
        Set(ByVal Value As Double)
            m_Ydist = Value
        End Set
    End Property
    Public Property Zdist() As Double
        Get
            Return (m_Zdist)
        End Get
        Set(ByVal Value As Double)
            m_Zdist = Value
        End Set
    End Property
    Public Property lUnit() As Integer
        Get
            Return (m_lUnit)
        End Get
        Set(ByVal Value As Integer)
            m_lUnit = Value
        End Set
    End Property
    Public Property wUnit() As Integer
        Get
            Return (m_wUnit)
        End Get
        Set(ByVal Value As Integer)
            m_wUnit = Value
        End Set
    End Property
    Public Property hUnit() As Integer
        Get
            Return (m_hUnit)
        End Get
        Set(ByVal Value As Integer)
            m_hUnit = Value
        End Set
    End Property
    Public Property xUnit() As Integer
        Get
            Return (m_xUnit)
        End Get
        Set(ByVal Value As Integer)
            m_xUnit = Value
        End Set
    End Property
    Public Property yunit() As Integer
        Get
            Return (m_yunit)
        End Get
        Set(ByVal Value As Integer)
            m_yunit = Value
        End Set
    End Property
    Public Property zUnit() As Integer
        Get
            Return (m_zUnit)
        End Get
        Set(ByVal Value As Integer)
            m_zUnit = Value
        End Set
    End Property


End Class
