''' <summary>
''' Stores the data for one cable: its name, x and z position, length and width, each with an
''' integer unit code, plus a colour, an opening value and its unit, a flag, the graphic object
''' drawn for it, a visibility flag, three counts and two cooling values. Each property only stores
''' and returns its field with no checks or conversion, so no value is derived from another, and the
''' graphic object stays Nothing until a caller assigns one.
''' </summary>
Public Class CableVO

    Dim m_name As String
    Dim m_x As Double
    Dim m_z As Double
    Dim m_len As Double
    Dim m_wid As Double
    ''' <summary>
    ''' One unit code per measured value (x, z, len, wid); values are never converted, so each must
    ''' be read with its own code.
    ''' </summary>
    Dim m_xunit As Integer
    Dim m_zunit As Integer
    Dim m_lenunit As Integer
    Dim m_widunit As Integer
    Dim m_clr As Color
    Dim m_open As Double
    ''' <summary>
    ''' Unlike the other unit codes this one is held as a Double.
    ''' </summary>
    Dim m_openunit As Double
    Dim m_flag As Boolean
    ''' <summary>
    ''' The drawn object for the cable; Nothing until a caller sets it.
    ''' </summary>
    Dim m_cablegraphicobject As GraphicObjects.GraphicObject
    Dim m_visibility As Boolean
    Dim m_x_cnt As Integer
    Dim m_y_cnt As Integer
    Dim m_z_cnt As Integer

    'cablecoolingef
    Dim m_coolcfm As Double
    Dim m_ctray As Integer

    Public Property name() As String
        Get
            Return m_name
        End Get
        Set(ByVal Value As String)
            m_name = Value
        End Set
    End Property

    Public Property x() As Double
        Get
            Return m_x
        End Get
        Set(ByVal Value As Double)
            m_x = Value
        End Set
    End Property
    Public Property z() As Double
        Get
            Return m_z
        End Get
        Set(ByVal Value As Double)
            m_z = Value
        End Set
    End Property
    Public Property len() As Double
        Get
            Return m_len
        End Get
        Set(ByVal Value As Double)
            m_len = Value
        End Set
    End Property
    Public Property wid() As Double
        Get
            Return m_wid
        End Get
        Set(ByVal Value As Double)
            m_wid = Value
        End Set
    End Property
    Public Property xunit() As Integer
        Get
            Return m_xunit
        End Get
        Set(ByVal Value As Integer)
            m_xunit = Value
        End Set
    End Property
    Public Property zunit() As Integer
        Get
            Return m_zunit
        End Get
        Set(ByVal Value As Integer)
            m_zunit = Value
        End Set
    End Property
    Public Property lenunit() As Integer
        Get
            Return m_lenunit
        End Get
        Set(ByVal Value As Integer)
            m_lenunit = Value
        End Set
    End Property
    ''' <summary>
    ''' The property type is String while the field is Integer, so Set converts the text to a number
    ''' (for example "3" is stored as 3) and Get returns that number as text; text that is not a
    ''' number throws an InvalidCastException on Set.
    ''' </summary>
    Public Property widunit() As String
        Get
            Return m_widunit
        End Get
        Set(ByVal Value As String)
            m_widunit = Value
        End Set
    End Property
    Public Property clr() As Color
        Get
            Return m_clr
        End Get
        Set(ByVal Value As Color)
            m_clr = Value
        End Set
    End Property
    Public Property open() As Double
        Get
            Return m_open
        End Get
        Set(ByVal Value As Double)
            m_open = Value
        End Set
    End Property
    Public Property openunit() As Double
        Get
            Return m_openunit
        End Get
        Set(ByVal Value As Double)
            m_openunit = Value
        End Set
    End Property
    Public Property flag() As Boolean
        Get
            Return m_flag
        End Get
        Set(ByVal Value As Boolean)
            m_flag = Value
        End Set
    End Property

    Public Property cablegraphicobject() As GraphicObjects.GraphicObject
        Get
            Return m_cablegraphicobject
        End Get
        Set(ByVal value As GraphicObjects.GraphicObject)
            m_cablegraphicobject = value
        End Set
    End Property
    ''' <summary>
    ''' Gets and sets m_visibility, the cable's visibility flag.
    ''' </summary>
    Public Property NewProperty() As Boolean
        Get
            Return m_visibility
        End Get
        Set(ByVal Value As Boolean)
            m_visibility = Value
        End Set
    End Property
    Public Property x_cnt() As Integer
        Get
            Return m_x_cnt
        End Get
        Set(ByVal Value As Integer)
            m_x_cnt = Value
        End Set
    End Property
    Public Property y_cnt() As Integer
        Get
            Return m_y_cnt
        End Get
        Set(ByVal Value As Integer)
            m_y_cnt = Value
        End Set
    End Property
    Public Property z_cnt() As Integer
        Get
            Return m_z_cnt
        End Get
        Set(ByVal Value As Integer)
            m_z_cnt = Value
        End Set
    End Property

    Public Property coolcfm() As Double
        Get
            Return m_coolcfm
        End Get
        Set(ByVal value As Double)
            m_coolcfm = value
        End Set
    End Property

    Public Property ctray() As Integer
        Get
            Return m_ctray
        End Get
        Set(ByVal value As Integer)
            m_ctray = value
        End Set
    End Property

End Class
