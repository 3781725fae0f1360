''' <summary>
''' Holds a cylinder's height, centre X, Y and Z, and radius, each with its own integer unit code,
''' plus a vertical flag and an integer plane number. Every property only stores and returns its
''' private field, so no unit conversion, radius check or centre calculation happens here. Unlike
''' CylBlockVO, the plane number is exposed as an Integer, so no text conversion takes place.
''' </summary>
Public Class CylinderVO
    Private m_height As Double
    ''' <summary>
    ''' The centre point is stored as three separate coordinates; setting one never changes the
    ''' others or the height.
    ''' </summary>
    Private m_Xcent As Double
    Private m_Ycent As Double
    Private m_zcent As Double
    ''' <summary>
    ''' Radius as given; zero or negative values are stored without any check.
    ''' </summary>
    Private m_Rad As Double
    ''' <summary>
    ''' Five unit codes paired in order with height, X, Y, Z and radius; they start at 0 and are not
    ''' applied to any value here.
    ''' </summary>
    Private m_hUnit As Integer
    Private m_xUnit As Integer
    Private m_yUnit As Integer
    Private m_zunit As Integer
    Private m_rUnit As Integer
    ''' <summary>
    ''' A vertical flag, False by default, and a plane number, 0 by default; both are stored
    ''' independently of the dimensions.
    ''' </summary>
    Private m_vert As Boolean
    Private m_plane As Integer

    Public Property height() As Double
        Get
            Return (m_height)
        End Get
        Set(ByVal value As Double)
            m_height = value
        End Set
    End Property
    Public Property Xcent() As Double
        Get
            Return (m_Xcent)
        End Get
        Set(ByVal value As Double)
            m_Xcent = value
        End Set
    End Property
    Public Property Ycent() As Double
        Get
            Return (m_Ycent)
        End Get
        Set(ByVal value As Double)
            m_Ycent = value
        End Set
    End Property
    Public Property zcent() As Double
        Get
            Return (m_zcent)
        End Get
        Set(ByVal value As Double)
            m_zcent = value
        End Set
    End Property
    Public Property Rad() As Double
        Get
            Return (m_Rad)
        End Get
        Set(ByVal value As Double)
            m_Rad = value
        End Set
    End Property
    Public Property hUnit() As Integer
        Get
            Return (m_hUnit)
        End Get
        Set(ByVal value As Integer)
            m_hUnit = value
        End Set
    End Property
    Public Property xUnit() As Integer
        Get
            Return (m_xUnit)
        End Get
        Set(ByVal value As Integer)
            m_xUnit = value
        End Set
    End Property
    Public Property yUnit() As Integer
        Get
            Return (m_yUnit)
        End Get
        Set(ByVal value As Integer)
            m_yUnit = value
        End Set
    End Property
    Public Property zunit() As Integer
        Get
            Return (m_zunit)
        End Get
        Set(ByVal value As Integer)
            m_zunit = value
        End Set
    End Property
    Public Property rUnit() As Integer
        Get
            Return (m_rUnit)
        End Get
        Set(ByVal value As Integer)
            m_rUnit = value
        End Set
    End Property
    Public Property vert() As Boolean
        Get
            Return (m_vert)
        End Get
        Set(ByVal Value As Boolean)
            m_vert = Value
        End Set
    End Property
    Public Property plane() As Integer
        Get
            Return (m_plane)
        End Get
        Set(ByVal Value As Integer)
            m_plane = Value
        End Set
    End Property
End Class
