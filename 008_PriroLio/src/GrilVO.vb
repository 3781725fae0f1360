''' <summary>
''' Holds one named item's settings as read/write properties over private fields. These are align
''' and num values, x and z distances, length and width, each paired with a unit code, plus an
''' open-area figure with its unit code, colour, flags, flow data and a graphic object. Two
''' ArrayLists hold further graphic objects through indexed properties whose setters append rather
''' than replace. Nothing is validated or converted. New instances start with the language defaults:
''' Nothing, zero, False and Color.Empty.
''' </summary>
Public Class GrilVO

#Region " Variables Declarations "

    Private m_name As String
    ''' <summary>
    ''' align and num are Integer values stored as given; nothing here checks their range.
    ''' </summary>
    Private m_align As Integer
    Private m_num As Integer
    ''' <summary>
    ''' xdist and zdist pair with xunit and zunit, and len and wid with lunit and wunit; the class
    ''' keeps each number and its unit code side by side and never converts.
    ''' </summary>
    Private m_xdist As Double
    Private m_zdist As Double
    Private m_len As Double
    Private m_wid As Double
    Private m_xunit As Integer
    Private m_zunit As Integer
    Private m_lunit As Integer
    Private m_wunit As Integer
    ''' <summary>
    ''' Starts as Color.Empty until assigned; being a structure, the stored colour is a copy of the
    ''' one passed in.
    ''' </summary>
    Private m_color As System.Drawing.Color

    ''' <summary>
    ''' flag and flag2 are independent Booleans with no behaviour in this class.
    ''' </summary>
    Private m_flag As Boolean
    Private m_flag2 As Boolean
    Private m_grilGraphicobject As GraphicObjects.GraphicObject
    ''' <summary>
    ''' Paired with m_perOpenAreaUnit; the setter accepts any Double without a range check.
    ''' </summary>
    Private m_perOpenArea As Double
    Private m_perOpenAreaUnit As Integer

    Private m_inds As Boolean
    ''' <summary>
    ''' Both lists start empty on each new instance, so every GrilVO has its own lists, and reading
    ''' any index before the first append throws ArgumentOutOfRangeException.
    ''' </summary>
    Private m_lineobject1 As ArrayList = New ArrayList()
    Private m_lineobject2 As ArrayList = New ArrayList()
    ''' <summary>
    ''' A single Double with no unit field of its own.
    ''' </summary>
    Private m_flowdata As Double

    Private m_visibility As Boolean
    ''' <summary>
    ''' Integer counts along x, y and z, independent of xdist, zdist, len and wid.
    ''' </summary>
    Private m_x_cnt As Integer
    Private m_y_cnt As Integer
    Private m_z_cnt As Integer

#End Region

#Region " Public Property Procedures "

    Public Property name() As String
        Get
            Return m_name
        End Get
        Set(ByVal Value As String)
            m_name = Value
        End Set
    End Property
    Public Property align() As Integer
        Get
            Return m_align
        End Get
        Set(ByVal Value As Integer)
            m_align = Value
        End Set
    End Property
    Public Property num() As Integer
        Get
            Return m_num
        End Get
        Set(ByVal Value As Integer)
            m_num = Value
        End Set
    End Property
    Public Property xdist() As Double
        Get
            Return m_xdist
        End Get
        Set(ByVal Value As Double)
            m_xdist = Value
        End Set
    End Property
    Public Property zdist() As Double
        Get
            Return m_zdist
        End Get
        Set(ByVal Value As Double)
            m_zdist = Value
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
    Public Property lunit() As Integer
        Get
            Return m_lunit
        End Get
        Set(ByVal Value As Integer)
            m_lunit = Value
        End Set
    End Property
    Public Property wunit() As Integer
        Get
            Return m_wunit
        End Get
        Set(ByVal Value As Integer)
            m_wunit = Value
        End Set
    End Property
    Public Property color() As System.Drawing.Color
        Get
            Return m_color
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_color = Value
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
    Public Property flag2() As Boolean
        Get
            Return m_flag2
        End Get
        Set(ByVal Value As Boolean)
            m_flag2 = Value
        End Set
    End Property
    Public Property grilGraphicobject() As GraphicObjects.GraphicObject
        Get
            Return m_grilGraphicobject
        End Get
        Set(ByVal Value As GraphicObjects.GraphicObject)
            m_grilGraphicobject = Value
        End Set
    End Property
    Public Property perOpenArea() As Double
        Get
            Return m_perOpenArea
        End Get
        Set(ByVal Value As Double)
            m_perOpenArea = Value
        End Set
    End Property
    Public Property perOpenAreaUnit() As Integer
        Get
            Return m_perOpenAreaUnit
        End Get
        Set(ByVal Value As Integer)
            m_perOpenAreaUnit = Value
        End Set
    End Property
    Public Property inds() As Boolean
        Get
            Return m_inds
        End Get
        Set(ByVal Value As Boolean)
            m_inds = Value
        End Set
    End Property

    ''' <summary>
    ''' Default property, so g(i) reads lineobject1(i). The setter ignores its index and appends: on
    ''' a new instance, g(5) = obj stores obj at position 0, after which g(0) returns it and g(5)
    ''' throws.
    ''' </summary>
    Default Public Property lineobject1(ByVal index As Integer) As GraphicObjects.GraphicObject
        Get
            ' CType casts the stored Object back; reads use the position in append order, not the
            ' index used when setting.
            Return CType(m_lineobject1(index), GraphicObjects.GraphicObject)
        End Get
        Set(ByVal Value As GraphicObjects.GraphicObject)
            m_lineobject1.Add(Value)
        End Set

    End Property

    ''' <summary>
    ''' Same append-on-set rule as lineobject1 but not the default, so it must be named; its
    ''' positions count separately from lineobject1.
    ''' </summary>
    Public Property lineobject2(ByVal index As Integer) As GraphicObjects.GraphicObject
        Get
            Return CType(m_lineobject2(index), GraphicObjects.GraphicObject)
        End Get
        Set(ByVal Value As GraphicObjects.GraphicObject)

            m_lineobject2.Add(Value)

        End Set
    End Property
    Public Property flowdata() As Double
        Get
            Return m_flowdata
        End Get
        Set(ByVal Value As Double)
            m_flowdata = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored only; nothing in this class shows or hides grilGraphicobject when it changes.
    ''' </summary>
    Public Property visibility() As Boolean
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


#End Region

End Class
